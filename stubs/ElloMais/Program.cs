// Stand-in for the ElloMais loyalty service that 069 clsElloMais (PBM "M") calls, for this
// project's tests and runs. It is no benefit operator: it pays and charges nobody. It listens on
// 127.0.0.1; the settings of section ElloMais (URL, Token, Usuario) point the program at
// http://127.0.0.1:<port>/ with the token it was started with.
//   dotnet ElloMais.dll <port> <token> <program.json>
// program.json holds the store's program as the operator would hold it:
//   {"clientes":[{"nome":"...","numero_cartao":"...","cpf":"...","telefone":"...","endereco":"..."}],
//    "produtos":[{"ean":"7890000000000","desconto":20}]}
// Every call needs the header api-token "{<token>}", else 401. Each answer carries status (0 when
// done) and msg; sales live in memory. Only the methods the pre-authorisation calls are served:
//   POST consultar_clientes   chave, tipo: 1 finds the customers whose name holds chave (any case);
//                             any other tipo the one whose card or CPF is chave.
//   POST iniciar_venda        opens a sale for the customer of cartao, else of cpf, under the next
//                             authorisation number.
//   POST autorizar_venda      the open sale's products: one of the program gets its discount (none
//                             with sem_desconto, paid on credit), one outside it is refused.
//   POST fechar_venda         closes the authorised sale of that customer (cpf), once: its receipt
//                             lines (cupom) list the authorisation, customer and products.
//   POST confirmar_venda      confirms a closed sale, once, with the document it went out on.
//   POST cancelar_venda       cancels a started sale (the Adm's total cancellation), once.
// Any other method answers 404.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace ElloMaisStandIn
{
    static class Program
    {
        static JsonArray Clientes, Produtos;
        static readonly Dictionary<int, JsonNode> Vendas = new Dictionary<int, JsonNode>();
        static readonly Dictionary<int, JsonArray> Autorizadas = new Dictionary<int, JsonArray>();
        static readonly HashSet<int> Fechadas = new HashSet<int>(), Confirmadas = new HashSet<int>(), Canceladas = new HashSet<int>();
        static int ProximaVenda = 7001;
        static string Token;
        static readonly JsonSerializerOptions Json = new JsonSerializerOptions { Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8793;
            Token = args.Length > 1 ? args[1] : "";
            JsonNode programa = args.Length > 2 ? JsonNode.Parse(File.ReadAllText(args[2])) : new JsonObject();
            Clientes = programa["clientes"] as JsonArray ?? new JsonArray();
            Produtos = programa["produtos"] as JsonArray ?? new JsonArray();
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("ElloMais stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo;
                JsonNode corpo;
                try { codigo = Atender(ctx.Request, out corpo); }
                catch (Exception ex) { codigo = 500; corpo = new JsonObject { ["status"] = 500, ["msg"] = ex.Message }; }
                byte[] dados = Encoding.UTF8.GetBytes(corpo.ToJsonString(Json));
                ctx.Response.StatusCode = codigo;
                ctx.Response.ContentType = "application/json; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        static int Atender(HttpListenerRequest req, out JsonNode resposta)
        {
            if (req.Headers["api-token"] != "{" + Token + "}")
            {
                resposta = new JsonObject { ["status"] = 401, ["msg"] = "Token inválido." };
                return 401;
            }
            string metodo = req.Url.AbsolutePath.Trim('/').Split('/').Last();
            JsonNode corpo = null;
            if (req.HttpMethod == "POST")
                using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = JsonNode.Parse(leitor.ReadToEnd());
            lock (Vendas)
            {
                switch (req.HttpMethod + " " + metodo)
                {
                    case "POST consultar_clientes": resposta = ConsultarClientes(corpo); return 200;
                    case "POST iniciar_venda": resposta = IniciarVenda(corpo); return 200;
                    case "POST autorizar_venda": resposta = AutorizarVenda(corpo); return 200;
                    case "POST fechar_venda": resposta = FecharVenda(corpo); return 200;
                    case "POST confirmar_venda": resposta = ConfirmarVenda(corpo); return 200;
                    case "POST cancelar_venda": resposta = CancelarVenda(corpo); return 200;
                }
            }
            resposta = new JsonObject { ["status"] = 404, ["msg"] = req.HttpMethod + " " + req.Url.AbsolutePath + " não existe." };
            return 404;
        }

        static string Texto(JsonNode no) => no == null ? "" : no.GetValueKind() == JsonValueKind.String ? no.GetValue<string>() : no.ToJsonString();

        static JsonNode ConsultarClientes(JsonNode corpo)
        {
            string chave = Texto(corpo["chave"]).Trim();
            bool porNome = Texto(corpo["tipo"]) == "1";
            var achados = Clientes.Where(c => porNome ? Texto(c["nome"]).IndexOf(chave, StringComparison.OrdinalIgnoreCase) >= 0
                                                      : chave != "" && (Texto(c["numero_cartao"]) == chave || Texto(c["cpf"]) == chave));
            return new JsonObject { ["status"] = 0, ["msg"] = "", ["clientes"] = new JsonArray(achados.Select(c => c.DeepClone()).ToArray()) };
        }

        static JsonNode Cliente(JsonNode corpo)
        {
            string cartao = Texto(corpo["cartao"]), cpf = Texto(corpo["cpf"]);
            return cartao != "" ? Clientes.FirstOrDefault(c => Texto(c["numero_cartao"]) == cartao)
                                : Clientes.FirstOrDefault(c => cpf != "" && Texto(c["cpf"]) == cpf);
        }

        static JsonNode IniciarVenda(JsonNode corpo)
        {
            JsonNode cliente = Cliente(corpo);
            if (cliente == null) return new JsonObject { ["status"] = 2, ["msg"] = "Cliente não cadastrado no programa." };
            int autorizacao = ProximaVenda++;
            Vendas[autorizacao] = cliente;
            return new JsonObject { ["status"] = 0, ["msg"] = "", ["nomecliente"] = Texto(cliente["nome"]), ["cpf"] = Texto(cliente["cpf"]),
                                    ["cartao"] = Texto(cliente["numero_cartao"]), ["autorizacao"] = autorizacao };
        }

        static JsonNode AutorizarVenda(JsonNode corpo)
        {
            int autorizacao = (int)corpo["autorizacao"];
            if (!Vendas.TryGetValue(autorizacao, out JsonNode cliente))
                return new JsonObject { ["status"] = 3, ["msg"] = "Venda " + autorizacao + " não iniciada." };
            bool semDesconto = corpo["sem_desconto"] != null && (bool)corpo["sem_desconto"];
            var produtos = new JsonArray();
            foreach (JsonNode p in corpo["produtos"] as JsonArray ?? new JsonArray())
            {
                string ean = Texto(p["ean"]);
                decimal bruto = decimal.Parse(Texto(p["preco_bruto"]), System.Globalization.CultureInfo.InvariantCulture);
                JsonNode doPrograma = Produtos.FirstOrDefault(x => Texto(x["ean"]) == ean);
                decimal perc = doPrograma == null || semDesconto ? 0m : decimal.Parse(Texto(doPrograma["desconto"]), System.Globalization.CultureInfo.InvariantCulture);
                decimal desconto = Math.Round(bruto * perc / 100m, 2);
                produtos.Add(new JsonObject
                {
                    ["status"] = doPrograma == null ? 1 : 0, ["msg"] = doPrograma == null ? "Produto fora do programa." : "",
                    ["ean"] = ean, ["codigo_interno"] = Texto(p["codigo_interno"]), ["descricao"] = Texto(p["descricao"]),
                    ["quantidade"] = (int)p["quantidade"], ["preco_bruto"] = bruto, ["perc_desconto"] = perc,
                    ["valor_desconto"] = desconto, ["preco_liquido"] = bruto - desconto
                });
            }
            Autorizadas[autorizacao] = produtos;
            return new JsonObject { ["status"] = 0, ["msg"] = "", ["nomecliente"] = Texto(cliente["nome"]), ["cpf"] = Texto(cliente["cpf"]),
                                    ["cartao"] = Texto(cliente["numero_cartao"]), ["autorizacao"] = autorizacao.ToString(), ["produtos"] = produtos.DeepClone() };
        }

        static JsonNode FecharVenda(JsonNode corpo)
        {
            int autorizacao = (int)corpo["autorizacao"];
            if (!Autorizadas.TryGetValue(autorizacao, out JsonArray produtos) || Texto(Vendas[autorizacao]["cpf"]) != Texto(corpo["cpf"]))
                return new JsonObject { ["status"] = 3, ["msg"] = "Venda " + autorizacao + " não autorizada." };
            if (!Fechadas.Add(autorizacao)) return new JsonObject { ["status"] = 4, ["msg"] = "Venda " + autorizacao + " já fechada." };
            var cupom = new JsonArray("ELLOMAIS", "AUTORIZACAO: " + autorizacao, "CLIENTE: " + Texto(Vendas[autorizacao]["nome"]));
            foreach (JsonNode p in produtos.Where(x => (int)x["status"] == 0))
                cupom.Add(Texto(p["ean"]) + " " + Texto(p["descricao"]) + " " + (int)p["quantidade"] + " x " + ((decimal)p["preco_liquido"]).ToString("0.00", System.Globalization.CultureInfo.InvariantCulture));
            return new JsonObject { ["status"] = 0, ["msg"] = "", ["nomecliente"] = Texto(Vendas[autorizacao]["nome"]), ["cupom"] = cupom };
        }

        static JsonNode ConfirmarVenda(JsonNode corpo)
        {
            int autorizacao = (int)corpo["autorizacao"];
            if (!Fechadas.Contains(autorizacao)) return new JsonObject { ["status"] = 5, ["msg"] = "Venda " + autorizacao + " não fechada." };
            if (!Confirmadas.Add(autorizacao)) return new JsonObject { ["status"] = 6, ["msg"] = "Venda " + autorizacao + " já confirmada." };
            return new JsonObject { ["status"] = 0, ["msg"] = "" };
        }

        static JsonNode CancelarVenda(JsonNode corpo)
        {
            int autorizacao = (int)corpo["autorizacao"];
            if (!Vendas.ContainsKey(autorizacao)) return new JsonObject { ["status"] = 3, ["msg"] = "Venda " + autorizacao + " não iniciada." };
            if (!Canceladas.Add(autorizacao)) return new JsonObject { ["status"] = 7, ["msg"] = "Venda " + autorizacao + " já cancelada." };
            return new JsonObject { ["status"] = 0, ["msg"] = "" };
        }
    }
}
