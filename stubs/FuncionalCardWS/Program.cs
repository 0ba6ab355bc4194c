// Stand-in for the Funcional Card GraphQL service that 069 clsFuncionalCardWS (PBM "C") calls, for
// this project's tests and runs. It is no benefit operator: it pays and charges nobody. It listens
// on 127.0.0.1; the settings of section FuncionalCardWS (URL, Usuario, Senha, as 069 FormConfigPBM
// writes them) point the program at http://127.0.0.1:<port>/ with the login and password it was
// started with.
//   dotnet FuncionalCardWS.dll [port] [login:password] [data file] [record file]
//   (default 8797, no login, no data, FuncionalCardWS.txt)
// It holds what the data file and then its console give it, one command a line:
//   cartao <card or CPF> <name>                          a beneficiary.
//   produto <EAN> <maximum price> <discount %> <name>    a product the programme covers.
//   autoriza <card> <EAN>:<qty> ...                      issues the next pre-authorisation number (from
//                    300001), as the programme does for its beneficiary; a card it doesn't know gets
//                    one too, refused with that reason; a product it doesn't cover is carried
//                    not authorised (statusCode 1).
// Each request is a JSON body {"query": "<GraphQL document>"} (parsed by GraphQL-Parser); the answer
// holds only the fields the document selects, as {"data": ...}, or {"errors": [{"message"}]} with
// the reason of a refusal, which the program shows. Every operation but createToken needs the header
// "Authorization: Bearer <token>". Each one answered is a line of the record file.
//   mutation createToken(login, password)               a token, for the login it was started with.
//   query Sales_transaction(authorizationID, ...)        a pre-authorisation not yet confirmed: its
//                    products at the maximum price less the discount, their total.
//   mutation Sales_confirmPreAuthorizedSale(customerCode, authorizationID, products)  the sale of that
//                    card's pre-authorisation, once, with products it authorised up to their
//                    quantity: CONFIRMADA, with its receipt (lines split by "@").
//   mutation Sales_updateInvoiceCode(authorizationID, invoiceCode, saleDate, ...)  the fiscal document
//                    of a confirmed sale, on a day (yyyy-MM-dd) not before its pre-authorisation.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Threading;
using GraphQLParser;
using GraphQLParser.AST;
using GraphQLParser.Exceptions;

namespace FuncionalCardWSStandIn
{
    class Recusa : Exception { public Recusa(string msg) : base(msg) { } }
    class Produto { public string Ean, Nome; public decimal Maximo, Desconto; }
    class Item { public string Ean; public Produto Produto; public int Qtd; public decimal Preco => Math.Round(Produto.Maximo * (1 - Produto.Desconto / 100m), 2); }
    class Autorizacao { public string Numero, Cartao, Recusa, Estado = "AUTORIZADA", Nota; public DateTime Criada; public List<Item> Itens; }

    static class Program
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static string Login = "", Senha = "", Registro = "FuncionalCardWS.txt";
        static readonly Dictionary<string, string> Cartoes = new Dictionary<string, string>();
        static readonly Dictionary<string, Produto> Produtos = new Dictionary<string, Produto>();
        static readonly Dictionary<string, Autorizacao> Autorizacoes = new Dictionary<string, Autorizacao>();
        static readonly HashSet<string> Tokens = new HashSet<string>();
        static int Proxima = 300000;
        static readonly JsonSerializerOptions Json = new JsonSerializerOptions { Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8797;
            if (args.Length > 1) { Login = args[1].Split(':')[0]; Senha = args[1].Substring(Login.Length).TrimStart(':'); }
            if (args.Length > 3) Registro = args[3];
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Funcional Card WS stand-in listening on 127.0.0.1:" + port);
            if (args.Length > 2) foreach (string linha in File.ReadAllLines(args[2])) Console.WriteLine(Comando(linha));
            new Thread(() => { string linha; while ((linha = Console.ReadLine()) != null) Console.WriteLine(Comando(linha)); }) { IsBackground = true }.Start();
            while (true)
            {
                var ctx = listener.GetContext();
                JsonObject resposta;
                try
                {
                    string corpo;
                    using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
                    lock (Autorizacoes) resposta = Executar((string)JsonNode.Parse(corpo)?["query"] ?? "", ctx.Request.Headers["Authorization"] ?? "");
                }
                catch (Exception ex) { resposta = Erro(ex.Message, null); }
                byte[] dados = Encoding.UTF8.GetBytes(resposta.ToJsonString(Json));
                ctx.Response.ContentType = "application/json; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        static string Comando(string linha)
        {
            string[] a = linha.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (a.Length == 0 || a[0].StartsWith("#")) return "";
            lock (Autorizacoes)
                switch (a[0].ToLowerInvariant())
                {
                    case "cartao":
                        Cartoes[a[1]] = string.Join(" ", a.Skip(2));
                        return "cartao " + a[1];
                    case "produto":
                        Produtos[a[1]] = new Produto { Ean = a[1], Maximo = decimal.Parse(a[2], Inv), Desconto = decimal.Parse(a[3], Inv), Nome = string.Join(" ", a.Skip(4)) };
                        return "produto " + a[1];
                    case "autoriza":
                        var aut = new Autorizacao { Numero = (++Proxima).ToString(), Cartao = a[1], Criada = DateTime.Now,
                            Itens = a.Skip(2).Select(s => s.Split(':')).Select(i => new Item { Ean = i[0], Produto = Produtos.GetValueOrDefault(i[0]), Qtd = int.Parse(i[1]) }).ToList() };
                        if (!Cartoes.ContainsKey(aut.Cartao)) aut.Recusa = "Cartão " + aut.Cartao + " não cadastrado no programa.";
                        Autorizacoes[aut.Numero] = aut;
                        string texto = "autorizacao " + aut.Numero + (aut.Recusa == null ? " " + aut.Criada.ToString("dd/MM/yyyy HH:mm:ss", Inv) : " recusada: " + aut.Recusa);
                        Anotar(texto);
                        return texto;
                }
            return "comando desconhecido: " + a[0];
        }

        static JsonObject Executar(string query, string bearer)
        {
            GraphQLDocument doc;
            try { doc = Parser.Parse(query); }
            catch (GraphQLSyntaxErrorException ex) { return Erro("Syntax Error: " + ex.Description, new JsonArray(new JsonObject { ["line"] = ex.Location.Line, ["column"] = ex.Location.Column })); }
            var op = doc.Definitions.OfType<GraphQLOperationDefinition>().FirstOrDefault();
            if (op == null) return Erro("O documento não traz operação.", null);
            var data = new JsonObject();
            foreach (GraphQLField campo in op.SelectionSet.Selections.OfType<GraphQLField>())
            {
                string nome = campo.Name.StringValue;
                var args = (campo.Arguments?.Items ?? new List<GraphQLArgument>()).ToDictionary(x => x.Name.StringValue, x => Valor(x.Value));
                string chamada = nome + " " + string.Join(" ", args.Where(x => x.Key != "password" && x.Value is JsonValue).Select(x => x.Key + "=" + x.Value));
                try
                {
                    if (nome != "createToken" && !Tokens.Contains(bearer.Replace("Bearer ", ""))) throw new Recusa("Acesso negado: token inválido.");
                    JsonObject resultado = (op.Operation, nome) switch
                    {
                        (OperationType.Mutation, "createToken") => CriarToken(args),
                        (OperationType.Query, "Sales_transaction") => Venda(Pendente(args, false)),
                        (OperationType.Mutation, "Sales_confirmPreAuthorizedSale") => Confirmar(args),
                        (OperationType.Mutation, "Sales_updateInvoiceCode") => Nota(args),
                        _ => throw new Recusa("Cannot query field \"" + nome + "\" on type \"" + op.Operation + "\"."),
                    };
                    data[nome] = Projetar(resultado, campo.SelectionSet, nome);
                    Anotar(chamada + " -> " + (string)resultado["status"]);
                }
                catch (Recusa r)
                {
                    Anotar(chamada + " -> RECUSA " + r.Message);
                    return Erro(r.Message, null, nome);
                }
            }
            return new JsonObject { ["data"] = data };
        }

        static JsonObject Erro(string msg, JsonArray locais, string caminho = null)
        {
            var erro = new JsonObject { ["message"] = msg };
            if (locais != null) erro["locations"] = locais;
            if (caminho != null) erro["path"] = new JsonArray(caminho);
            return new JsonObject { ["errors"] = new JsonArray(erro), ["data"] = null };
        }

        // An argument's literal as JSON: strings, numbers, booleans, enum names, lists and objects.
        static JsonNode Valor(GraphQLValue v) => v switch
        {
            GraphQLStringValue s => JsonValue.Create(s.Value.ToString()),
            GraphQLIntValue i => JsonValue.Create(decimal.Parse(i.Value.ToString(), Inv)),
            GraphQLFloatValue f => JsonValue.Create(decimal.Parse(f.Value.ToString(), NumberStyles.Float, Inv)),
            GraphQLBooleanValue b => JsonValue.Create(b.BoolValue),
            GraphQLEnumValue e => JsonValue.Create(e.Name.StringValue),
            GraphQLListValue l => new JsonArray((l.Values ?? new List<GraphQLValue>()).Select(Valor).ToArray()),
            GraphQLObjectValue o => new JsonObject((o.Fields ?? new List<GraphQLObjectField>()).Select(c => KeyValuePair.Create(c.Name.StringValue, Valor(c.Value)))),
            _ => null,
        };

        // The selected fields of a result, as a GraphQL server answers them; a field it doesn't hold is refused.
        static JsonNode Projetar(JsonNode valor, GraphQLSelectionSet selecao, string tipo)
        {
            if (valor is JsonArray lista) return new JsonArray(lista.Select(x => Projetar(x, selecao, tipo)).ToArray());
            if (valor is not JsonObject obj) return valor?.DeepClone();
            if (selecao == null) throw new Recusa("Field \"" + tipo + "\" must have a selection of subfields.");
            var saida = new JsonObject();
            foreach (GraphQLField f in selecao.Selections.OfType<GraphQLField>())
            {
                string nome = f.Name.StringValue;
                if (!obj.ContainsKey(nome)) throw new Recusa("Cannot query field \"" + nome + "\" on type \"" + tipo + "\".");
                saida[nome] = Projetar(obj[nome], f.SelectionSet, nome);
            }
            return saida;
        }

        static string Texto(Dictionary<string, JsonNode> args, string nome) => args.TryGetValue(nome, out JsonNode v) && v != null ? v.ToString() : "";

        static JsonObject CriarToken(Dictionary<string, JsonNode> args)
        {
            if (Texto(args, "login") != Login || Texto(args, "password") != Senha) throw new Recusa("Login ou senha inválidos.");
            string token = Guid.NewGuid().ToString("N");
            Tokens.Add(token);
            return new JsonObject { ["token"] = token, ["status"] = "TOKEN" };
        }

        // The pre-authorisation the arguments name, of that card when one is given, not yet confirmed.
        static Autorizacao Pendente(Dictionary<string, JsonNode> args, bool cartaoObrigatorio)
        {
            string numero = Texto(args, "authorizationID"), cartao = Texto(args, "customerCode");
            if (!Autorizacoes.TryGetValue(numero, out Autorizacao a)) throw new Recusa("Autorização " + numero + " não encontrada.");
            if (a.Recusa != null) throw new Recusa(a.Recusa);
            if ((cartaoObrigatorio || cartao != "") && cartao != a.Cartao) throw new Recusa("Cartão " + cartao + " não confere com a autorização " + numero + ".");
            if (a.Estado != "AUTORIZADA") throw new Recusa("Autorização " + numero + " já " + a.Estado.ToLowerInvariant() + ".");
            return a;
        }

        static JsonObject Venda(Autorizacao a)
        {
            decimal total = a.Itens.Where(i => i.Produto != null).Sum(i => i.Preco * i.Qtd);
            var produtos = a.Itens.Select(i => (JsonNode)new JsonObject
            {
                ["ean"] = i.Ean, ["description"] = i.Produto?.Nome ?? "", ["maxConsumerPrice"] = i.Produto?.Maximo ?? 0m,
                ["unitPrice"] = i.Produto == null ? 0m : i.Preco, ["quantity"] = i.Qtd, ["medicalPrescription"] = null,
                ["status"] = i.Produto == null ? "NAO AUTORIZADO" : "AUTORIZADO", ["statusCode"] = i.Produto == null ? 1 : 0,
                ["statusMessage"] = i.Produto == null ? "Produto não coberto pelo programa." : "",
            });
            return new JsonObject
            {
                ["createdAt"] = a.Criada.ToString("yyyy-MM-ddTHH:mm:ss", Inv), ["authorizationID"] = a.Numero, ["totalValue"] = total,
                ["moneyPaidValue"] = total, ["cardPaidValue"] = 0m, ["cardBalance"] = 0m, ["products"] = new JsonArray(produtos.ToArray()),
                ["status"] = a.Estado, ["statusCode"] = 0, ["statusMessage"] = "", ["receipt"] = null,
            };
        }

        static JsonObject Confirmar(Dictionary<string, JsonNode> args)
        {
            Autorizacao a = Pendente(args, true);
            var vendidos = new List<Item>();
            foreach (JsonNode p in args.GetValueOrDefault("products") as JsonArray ?? new JsonArray())
            {
                string ean = (string)p["ean"];
                Item item = a.Itens.FirstOrDefault(i => i.Ean == ean && i.Produto != null);
                int qtd = (int)(decimal)p["quantity"];
                if (item == null || qtd <= 0 || qtd > item.Qtd) throw new Recusa("Produto " + ean + " (" + qtd + ") fora da autorização " + a.Numero + ".");
                vendidos.Add(new Item { Ean = ean, Produto = item.Produto, Qtd = qtd });
            }
            if (vendidos.Count == 0) throw new Recusa("Nenhum produto da autorização " + a.Numero + " na venda.");
            a.Estado = "CONFIRMADA";
            a.Itens = vendidos;
            JsonObject venda = Venda(a);
            venda["createdAt"] = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss", Inv);
            venda["receipt"] = string.Join("@", new[] { "FUNCIONAL CARD", "AUTORIZACAO: " + a.Numero, "CARTAO: " + a.Cartao, Cartoes[a.Cartao] }
                .Concat(vendidos.Select(i => i.Ean + " " + i.Produto.Nome + " " + i.Qtd + " x " + i.Preco.ToString("0.00", Inv)))
                .Append("TOTAL: " + ((decimal)venda["totalValue"]).ToString("0.00", Inv)));
            return venda;
        }

        static JsonObject Nota(Dictionary<string, JsonNode> args)
        {
            string numero = Texto(args, "authorizationID");
            if (!Autorizacoes.TryGetValue(numero, out Autorizacao a) || a.Estado != "CONFIRMADA") throw new Recusa("Venda da autorização " + numero + " não confirmada.");
            if (!DateTime.TryParseExact(Texto(args, "saleDate"), "yyyy-MM-dd", Inv, DateTimeStyles.None, out DateTime dia) || dia < a.Criada.Date)
                throw new Recusa("Data da venda inválida: " + Texto(args, "saleDate") + ".");
            a.Nota = Texto(args, "invoiceCode");
            return new JsonObject { ["status"] = "NOTA " + a.Nota, ["statusCode"] = 0, ["statusMessage"] = "" };
        }

        static void Anotar(string linha) => File.AppendAllText(Registro, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv) + " " + linha + Environment.NewLine);
    }
}
