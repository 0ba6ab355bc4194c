// Stand-in for the loyalty service that 057 ClassFranchisingBrasil calls (settings section FIDELIDADE,
// TIPO 3), for this project's tests and runs. It listens on 127.0.0.1 (default port 8000); the
// section's URL points the program at 127.0.0.1:<port> (with or without http://) and its BANDEIRA
// gives the store's brand, sent in the "bandeira" header.
//   dotnet Fidelidade.dll [port] [brand] [folder] [data.json]
// The folder (default "fidelidade" in the current one) keeps each message taken as
// <n>-<desconto|venda|devolucao>.json, and is read again at the start. The data file names the
// programme's members and the products it discounts:
//   {"clientes":[{"cpf":"52998224725","cartao":"7001"}],"produtos":[{"ean":"400","desconto":10}]}
// Every call is a JSON POST, answered with a JSON object whose first value is "OK" when taken:
//   POST .../desconto   {sCpf, sCartao, sEan, ...}: "desconto", the product's % for a member (a
//                       customer of the data file, by CPF or card, or one with a sale recorded
//                       here), else 0.
//   POST .../venda      the sale: recorded; "cupom" gives the receipt's text (lines ended by CR LF, as
//                       the checkout splits it) with the points of the sale (one a whole real) and the
//                       customer's balance over the sales recorded.
//   POST .../devolucao  the return: recorded.
// A sale or return whose brand is not the one it was started with is refused (403), and a
// discount asked with another brand as well; nothing refused is kept.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json.Nodes;

namespace FidelidadeStandIn
{
    static class Program
    {
        static string Bandeira, Pasta;
        static JsonObject Dados = new JsonObject();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8000;
            Bandeira = args.Length > 1 ? args[1] : "FIDELIDADE";
            Pasta = Path.GetFullPath(args.Length > 2 ? args[2] : "fidelidade");
            if (args.Length > 3) Dados = JsonNode.Parse(File.ReadAllText(args[3])).AsObject();
            Directory.CreateDirectory(Pasta);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Loyalty service stand-in listening on 127.0.0.1:" + port + ", brand " + Bandeira + ", folder " + Pasta);
            while (true)
            {
                var ctx = listener.GetContext();
                try { Atender(ctx); }
                catch (Exception ex) { Responder(ctx.Response, 500, Resposta("ERRO", ex.Message)); }
            }
        }

        static void Atender(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            string funcao = req.Url.AbsolutePath.TrimEnd('/').Split('/').Last().ToLowerInvariant();
            if (req.HttpMethod != "POST" || !new[] { "desconto", "venda", "devolucao" }.Contains(funcao))
            {
                Responder(ctx.Response, 404, Resposta("ERRO", req.HttpMethod + " " + req.Url.AbsolutePath + " não existe."));
                return;
            }
            string bandeira = req.Headers["bandeira"];
            if (bandeira != Bandeira && (funcao != "desconto" || bandeira != null))
            {
                Responder(ctx.Response, 403, Resposta("ERRO", "Bandeira não autorizada: " + bandeira));
                return;
            }
            string corpo;
            using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
            var msg = JsonNode.Parse(corpo).AsObject();
            File.WriteAllText(Path.Combine(Pasta, (Directory.GetFiles(Pasta, "*.json").Length + 1).ToString("D4") + "-" + funcao + ".json"), msg.ToJsonString());

            if (funcao == "desconto")
            {
                string cpf = Texto(msg["sCpf"]), cartao = Texto(msg["sCartao"]);
                bool membro = Lista("clientes").Any(c => (cpf != "" && Texto(c["cpf"]) == cpf) || (cartao != "" && Texto(c["cartao"]) == cartao)) || Vendas(cpf).Any();
                var produto = Lista("produtos").FirstOrDefault(p => Texto(p["ean"]) == Texto(msg["sEan"]));
                var r = Resposta("OK", null);
                r["desconto"] = membro && produto != null ? (decimal)produto["desconto"] : 0m;
                Responder(ctx.Response, 200, r);
            }
            else if (funcao == "venda")
            {
                string cpf = Texto(msg["strCli"]?["scpf"]);
                long pontos = Pontos(msg), saldo = Vendas(cpf).Sum(Pontos);
                var r = Resposta("OK", null);
                r["cupom"] = "PROGRAMA FIDELIDADE " + Bandeira + "\r\nCPF: " + cpf + "\r\nVenda: " + Texto(msg["sNroVenda"]) +
                             "\r\nPontos nesta compra: " + pontos + "\r\nSaldo de pontos: " + saldo;
                Responder(ctx.Response, 200, r);
            }
            else Responder(ctx.Response, 200, Resposta("OK", null));
        }

        /// <summary>The sales recorded in the folder for a CPF.</summary>
        static IEnumerable<JsonObject> Vendas(string cpf) =>
            cpf == "" ? Enumerable.Empty<JsonObject>() :
            Directory.GetFiles(Pasta, "*-venda.json").Select(f => JsonNode.Parse(File.ReadAllText(f)).AsObject()).Where(v => Texto(v["strCli"]?["scpf"]) == cpf);

        static long Pontos(JsonObject venda) => (long)Math.Floor(decimal.Parse(Texto(venda["dValor"]), CultureInfo.InvariantCulture));

        static IEnumerable<JsonNode> Lista(string nome) => Dados[nome] is JsonArray a ? a : Enumerable.Empty<JsonNode>();

        static string Texto(JsonNode n) => n == null ? "" : n.ToString().Trim();

        static JsonObject Resposta(string status, string mensagem)
        {
            var r = new JsonObject { ["status"] = status };
            if (mensagem != null) r["mensagem"] = mensagem;
            return r;
        }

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
