// Stand-in for the LocAPP customer and title API that 057 ClassLocAPPAPI calls, for this project's
// tests and runs. It listens on 127.0.0.1 (port from the command line, default 8791); the
// integration's URL setting (section INTEGRACOESOUTRAS_LOCAPP, key URL) points the program at
// http://127.0.0.1:<port>/api/.
//   dotnet LocApp.dll [port]
// Every call needs the x-api-key (the store's CNPJ) and x-api-secret headers, else 401; each key has
// its own data, kept in memory.
//   POST .../ApiPessoa/InsertOrUpdate  a JSON array of people: each needs an 11 or 14 digit CpfCnpj and
//                                      a Nome (else 400 and nothing is stored); stored by CpfCnpj, a new
//                                      one gets the next Numero; answers {"Sucesso":true,"Numeros":[...]}.
//   GET  .../ApiPessoa/Get             header cpfcnpj: the person as stored, or Sucesso false (404).
//   GET  .../ApiTitulo/Get             headers DataInicial, DataFinal (dd/MM/yyyy) and TipoTitulo: the
//                                      titles of that type whose DataEmissao falls in the range.
//   POST .../ApiTitulo/Insert          header TipoTitulo, a JSON array of titles: how a test or a run
//                                      gives the stand-in the titles it holds (the real service has them).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json.Nodes;

namespace LocAppStandIn
{
    static class Program
    {
        class Conta
        {
            public readonly Dictionary<string, JsonObject> Pessoas = new Dictionary<string, JsonObject>();
            public readonly List<KeyValuePair<string, JsonObject>> Titulos = new List<KeyValuePair<string, JsonObject>>();
        }

        static readonly Dictionary<string, Conta> Contas = new Dictionary<string, Conta>();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8791;
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("LocAPP API stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                try { Atender(ctx); }
                catch (Exception ex) { Responder(ctx.Response, 500, Falha(ex.Message)); }
            }
        }

        static void Atender(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            string chave = req.Headers["x-api-key"], segredo = req.Headers["x-api-secret"];
            if (string.IsNullOrWhiteSpace(chave) || string.IsNullOrWhiteSpace(segredo))
            {
                Responder(ctx.Response, 401, Falha("Chave ou segredo da API ausente."));
                return;
            }
            if (!Contas.TryGetValue(chave, out Conta conta)) Contas[chave] = conta = new Conta();
            string corpo;
            using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
            string rota = req.HttpMethod + " " + req.Url.AbsolutePath.TrimEnd('/').Split('/').Skip(1).Reverse().Take(2).Reverse().Aggregate((a, b) => a + "/" + b);

            switch (rota)
            {
                case "POST ApiPessoa/InsertOrUpdate":
                    {
                        var lista = Lista(corpo);
                        foreach (var p in lista)
                        {
                            string doc = (string)p["CpfCnpj"] ?? "";
                            if (!(doc.Length == 11 || doc.Length == 14) || !doc.All(char.IsDigit) || string.IsNullOrWhiteSpace((string)p["Nome"]))
                            {
                                Responder(ctx.Response, 400, Falha("Pessoa inválida: CpfCnpj '" + doc + "'."));
                                return;
                            }
                        }
                        var numeros = new JsonArray();
                        foreach (var p in lista)
                        {
                            string doc = (string)p["CpfCnpj"];
                            int numero = conta.Pessoas.TryGetValue(doc, out JsonObject antes) ? (int)antes["Numero"] : conta.Pessoas.Count + 1;
                            var nova = (JsonObject)p.DeepClone();
                            nova["Numero"] = numero;
                            conta.Pessoas[doc] = nova;
                            numeros.Add(numero);
                        }
                        Responder(ctx.Response, 200, new JsonObject { ["Sucesso"] = true, ["Numeros"] = numeros });
                        return;
                    }
                case "GET ApiPessoa/Get":
                    {
                        string doc = req.Headers["cpfcnpj"] ?? "";
                        if (conta.Pessoas.TryGetValue(doc, out JsonObject p))
                            Responder(ctx.Response, 200, new JsonObject { ["Sucesso"] = true, ["Pessoa"] = p.DeepClone() });
                        else
                            Responder(ctx.Response, 404, Falha("Pessoa não encontrada: " + doc));
                        return;
                    }
                case "POST ApiTitulo/Insert":
                    {
                        foreach (var t in Lista(corpo)) conta.Titulos.Add(new KeyValuePair<string, JsonObject>(req.Headers["TipoTitulo"] ?? "", t));
                        Responder(ctx.Response, 200, new JsonObject { ["Sucesso"] = true });
                        return;
                    }
                case "GET ApiTitulo/Get":
                    {
                        if (!Data(req.Headers["DataInicial"], out DateTime ini) || !Data(req.Headers["DataFinal"], out DateTime fim))
                        {
                            Responder(ctx.Response, 400, Falha("DataInicial e DataFinal devem ser dd/MM/yyyy."));
                            return;
                        }
                        var titulos = new JsonArray();
                        foreach (var t in conta.Titulos)
                            if (t.Key == (req.Headers["TipoTitulo"] ?? "") && Data((string)t.Value["DataEmissao"], out DateTime em) && em >= ini && em <= fim)
                                titulos.Add(t.Value.DeepClone());
                        Responder(ctx.Response, 200, new JsonObject { ["Sucesso"] = true, ["Titulos"] = titulos });
                        return;
                    }
            }
            Responder(ctx.Response, 404, Falha(req.HttpMethod + " " + req.Url.AbsolutePath + " não existe."));
        }

        static List<JsonObject> Lista(string corpo)
        {
            var lista = new List<JsonObject>();
            foreach (var item in JsonNode.Parse(corpo).AsArray()) lista.Add(item.AsObject());
            return lista;
        }

        static bool Data(string texto, out DateTime data) =>
            DateTime.TryParseExact((texto ?? "").Trim().Split(' ')[0], "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out data);

        static JsonObject Falha(string mensagem) => new JsonObject { ["Sucesso"] = false, ["Messagem"] = mensagem };

        static void Responder(HttpListenerResponse resp, int status, JsonObject json)
        {
            byte[] dados = Encoding.UTF8.GetBytes(json.ToJsonString());
            resp.StatusCode = status;
            resp.ContentType = "application/json; charset=utf-8";
            resp.ContentLength64 = dados.Length;
            resp.OutputStream.Write(dados, 0, dados.Length);
            resp.Close();
        }
    }
}
