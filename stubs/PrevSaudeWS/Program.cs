// Stand-in for the PrevSaude web service that 069 clsPrevSaudeWS (PBM "D") calls, for this
// project's tests and runs. It is no benefit operator: it pays and charges nobody. It listens on
// 127.0.0.1; the settings of section PREVSAUDEWS (URL, Usuario, Senha, Token, as 069 FormConfigPBM
// writes them) point the program at http://127.0.0.1:<port>/ with the user, password and token it
// was started with.
//   dotnet PrevSaudeWS.dll <port> <user> <password> <token> <plans.json>
// plans.json holds the plans the store works with, as the operator would hold them:
//   {"planos":[{"codigo":10,"nome":"...","carteirinha":"","comunicado":"...","descontoFolha":true,
//     "beneficiarios":[{"nome":"...","cartao":"...","cpf":"...","nascimento":"yyyyMMdd"}],
//     "produtos":[{"ean":7890000000000,"descricao":"...","desconto":30,"qtdeMaxima":2,"receita":false}]}]}
// Every call needs HTTP Basic user:password and the header "token", else 401. Refusals answer
// {"codigo","mensagem"}; authorisations and sales live in memory.
//   GET  planos                        the plans.
//   POST autorizacoes                  plano, matricula (card or CPF of a beneficiary of the plan),
//                                      dtNascimento (checked when given), descontoFolha (only where the
//                                      plan takes it), itens: each product of the plan is authorised up
//                                      to its qtdeMaxima at pmc less the plan's discount (or the store's
//                                      pvf when lower); one outside the plan, or needing a prescription
//                                      sent without one, is refused. With any item authorised the
//                                      authorisation gets the next code; else codigoAutorizacao 0.
//   GET  autorizacoes/{n}              the authorisation, its items and its state.
//   POST vendas                        closes the sale of an authorisation once: only authorised items,
//                                      up to the authorised quantity, with a fiscal document.
//   POST vendas/confirmacao            confirms a closed sale once, for the access user and the
//                                      beneficiary's card or CPF.
//   POST autorizacoes/{n}/devolucao    returns items of a closed sale, up to what was sold and not yet
//                                      returned.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace PrevSaudeWSStandIn
{
    static class Program
    {
        class Item
        {
            public long Ean; public string Descricao, Situacao, Mensagem;
            public int Solicitada, Autorizada, Vendida, Devolvida;
            public decimal Pmc, PrecoVenda, APagar;
        }

        class Autorizacao
        {
            public int Codigo, CodigoVenda; public string Estado = "AUTORIZADA";
            public JsonObject Plano, Beneficiario; public List<Item> Itens = new List<Item>();
        }

        static JsonArray Planos;
        static readonly Dictionary<int, Autorizacao> Autorizacoes = new Dictionary<int, Autorizacao>();
        static int ProximaAutorizacao = 1001, ProximaVenda = 5001;
        static string Usuario, Senha, Token;
        static readonly JsonSerializerOptions Json = new JsonSerializerOptions { Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8792;
            Usuario = args.Length > 1 ? args[1] : "";
            Senha = args.Length > 2 ? args[2] : "";
            Token = args.Length > 3 ? args[3] : "";
            Planos = args.Length > 4 ? (JsonNode.Parse(File.ReadAllText(args[4]))["planos"] as JsonArray) : new JsonArray();
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("PrevSaude WS stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo;
                JsonNode corpo;
                try { codigo = Atender(ctx.Request, out corpo); }
                catch (Exception ex) { codigo = 500; corpo = new JsonObject { ["status"] = 500, ["error"] = "Internal Server Error", ["message"] = ex.Message }; }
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
            string basico = Convert.ToBase64String(Encoding.UTF8.GetBytes(Usuario + ":" + Senha));
            if (req.Headers["Authorization"] != "Basic " + basico || req.Headers["token"] != Token)
            {
                resposta = new JsonObject { ["status"] = 401, ["error"] = "Unauthorized", ["message"] = "Usuário, senha ou token inválidos." };
                return 401;
            }
            string[] partes = req.Url.AbsolutePath.Trim('/').Split('/');
            JsonNode corpo = null;
            if (req.HttpMethod == "POST")
                using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = JsonNode.Parse(leitor.ReadToEnd());
            lock (Autorizacoes)
            {
                string rota = req.HttpMethod + " " + (partes[0] == "autorizacoes" && partes.Length > 1 ? "autorizacoes/{n}" + (partes.Length > 2 ? "/" + partes[2] : "") : string.Join("/", partes));
                switch (rota)
                {
                    case "GET planos": return ListarPlanos(out resposta);
                    case "POST autorizacoes": return Autorizar(corpo, out resposta);
                    case "GET autorizacoes/{n}": return Consultar(partes[1], out resposta);
                    case "POST autorizacoes/{n}/devolucao": return Devolver(partes[1], corpo, out resposta);
                    case "POST vendas": return Fechar(corpo, out resposta);
                    case "POST vendas/confirmacao": return Confirmar(corpo, out resposta);
                }
            }
            resposta = new JsonObject { ["status"] = 404, ["error"] = "Not Found", ["message"] = req.HttpMethod + " " + req.Url.AbsolutePath + " não existe." };
            return 404;
        }

        static int Recusa(out JsonNode resposta, int status, string codigo, string mensagem)
        {
            resposta = new JsonObject { ["codigo"] = codigo, ["mensagem"] = mensagem };
            return status;
        }

        static string Texto(JsonNode no) => no == null ? "" : no.ToString();

        static int ListarPlanos(out JsonNode resposta)
        {
            var lista = new JsonArray();
            foreach (JsonNode p in Planos)
                lista.Add(new JsonObject { ["codigo"] = (int)p["codigo"], ["nome"] = Texto(p["nome"]), ["carteirinha"] = Texto(p["carteirinha"]), ["comunicado"] = new JsonObject { ["descricao"] = Texto(p["comunicado"]), ["imagem"] = "" } });
            resposta = lista;
            return 200;
        }

        static int Autorizar(JsonNode pedido, out JsonNode resposta)
        {
            int codigoPlano = (int)pedido["plano"];
            JsonObject plano = Planos.Select(p => p.AsObject()).FirstOrDefault(p => (int)p["codigo"] == codigoPlano);
            if (plano == null) return Recusa(out resposta, 404, "PLANO", "Plano " + codigoPlano + " não atendido pela loja.");
            string matricula = Texto(pedido["matricula"]).Trim();
            JsonObject beneficiario = matricula == "" ? null : plano["beneficiarios"].AsArray().Select(b => b.AsObject())
                .FirstOrDefault(b => Texto(b["cartao"]) == matricula || Texto(b["cpf"]) == matricula.Replace(".", "").Replace("-", ""));
            if (beneficiario == null) return Recusa(out resposta, 404, "BENEFICIARIO", "Beneficiário " + matricula + " não encontrado no plano " + codigoPlano + ".");
            string nascimento = Texto(pedido["dtNascimento"]);
            if (nascimento != "" && nascimento != Texto(beneficiario["nascimento"])) return Recusa(out resposta, 422, "NASCIMENTO", "Data de nascimento não confere.");
            bool folha = (bool)pedido["descontoFolha"];
            if (folha && !(bool)plano["descontoFolha"]) return Recusa(out resposta, 422, "FOLHA", "Plano " + codigoPlano + " não aceita desconto em folha.");
            JsonArray pedidos = pedido["itens"] as JsonArray;
            if (pedidos == null || pedidos.Count == 0) return Recusa(out resposta, 400, "ITENS", "Nenhum produto informado.");

            var aut = new Autorizacao { Plano = plano, Beneficiario = beneficiario };
            foreach (JsonNode p in pedidos)
            {
                long ean = (long)p["ean"];
                decimal pmc = (decimal)p["pmc"], pvf = (decimal)p["pvf"];
                var item = new Item { Ean = ean, Solicitada = (int)p["qtde"], Pmc = pmc, Situacao = "NEGADO" };
                JsonNode produto = plano["produtos"].AsArray().FirstOrDefault(x => (long)x["ean"] == ean);
                if (produto == null) item.Mensagem = "Produto não coberto pelo plano.";
                else if ((bool)produto["receita"] && (Texto(p["dtReceita"]) == "" || Texto(p["codigoNoCR"]) == "")) item.Mensagem = "Receita obrigatória.";
                else if (item.Solicitada <= 0) item.Mensagem = "Quantidade inválida.";
                else
                {
                    int maximo = (int)produto["qtdeMaxima"];
                    item.Autorizada = Math.Min(item.Solicitada, maximo);
                    decimal precoPlano = Math.Round(pmc * (100 - (decimal)produto["desconto"]) / 100, 2);
                    item.PrecoVenda = pvf > 0 && pvf < precoPlano ? pvf : precoPlano;
                    item.APagar = folha ? 0 : item.PrecoVenda * item.Autorizada;
                    item.Situacao = item.Autorizada < item.Solicitada ? "AUTORIZADO PARCIAL" : "AUTORIZADO";
                    item.Mensagem = item.Autorizada < item.Solicitada ? "Quantidade limitada a " + maximo + "." : "";
                }
                item.Descricao = produto == null ? "" : Texto(produto["descricao"]);
                aut.Itens.Add(item);
            }
            var obj = new JsonObject { ["beneficiario"] = Texto(beneficiario["nome"]), ["mensagens"] = new JsonArray() };
            if (aut.Itens.Any(i => i.Autorizada > 0))
            {
                aut.Codigo = ProximaAutorizacao++;
                Autorizacoes[aut.Codigo] = aut;
                obj["codigoAutorizacao"] = aut.Codigo;
            }
            else
            {
                obj["codigoAutorizacao"] = 0;
                obj["codigo"] = "NEGADA";
                obj["mensagem"] = "Nenhum produto autorizado.";
            }
            obj["itens"] = Itens(aut);
            resposta = obj;
            return 200;
        }

        static JsonArray Itens(Autorizacao aut)
        {
            var lista = new JsonArray();
            foreach (Item i in aut.Itens)
                lista.Add(new JsonObject
                {
                    ["ean"] = i.Ean, ["descricao"] = i.Descricao, ["medico"] = "", ["qtdeSolicitada"] = i.Solicitada,
                    ["qtdeAutorizada"] = i.Autorizada, ["situacao"] = i.Situacao, ["mensagem"] = i.Mensagem,
                    ["pmc"] = i.Pmc, ["precoVenda"] = i.PrecoVenda, ["valorAPagarBeneficiario"] = i.APagar
                });
            return lista;
        }

        static bool Achar(string sCodigo, out Autorizacao aut) =>
            Autorizacoes.TryGetValue(int.TryParse(sCodigo, out int n) ? n : -1, out aut);

        static int Consultar(string sCodigo, out JsonNode resposta)
        {
            if (!Achar(sCodigo, out Autorizacao aut)) return Recusa(out resposta, 404, "AUTORIZACAO", "Autorização " + sCodigo + " não encontrada.");
            resposta = new JsonObject
            {
                ["codigoAutorizacao"] = aut.Codigo, ["beneficiario"] = Texto(aut.Beneficiario["nome"]), ["mensagem"] = aut.Estado,
                ["mensagens"] = new JsonObject { ["mensagem"] = "Autorização " + aut.Codigo + " " + aut.Estado }, ["itens"] = Itens(aut)
            };
            return 200;
        }

        static int Fechar(JsonNode pedido, out JsonNode resposta)
        {
            string sCodigo = Texto(pedido["autorizacao"]);
            if (!Achar(sCodigo, out Autorizacao aut)) return Recusa(out resposta, 404, "AUTORIZACAO", "Autorização " + sCodigo + " não encontrada.");
            if (aut.Estado != "AUTORIZADA") return Recusa(out resposta, 409, "VENDA", "Autorização " + sCodigo + " já foi fechada.");
            JsonNode cupom = (pedido["cupom"] as JsonArray)?.FirstOrDefault();
            bool documento = cupom != null && (Texto(cupom["cupomECF"]) != "" || ((cupom["cupomESAT"] as JsonArray)?.Any(s => Texto(s["chave"]) != "") ?? false));
            if (!documento) return Recusa(out resposta, 422, "CUPOM", "Documento fiscal da venda não informado.");
            JsonArray vendidos = pedido["itens"] as JsonArray;
            if (vendidos == null || vendidos.Count == 0) return Recusa(out resposta, 422, "ITENS", "Nenhum produto vendido.");
            foreach (JsonNode v in vendidos)
            {
                Item item = aut.Itens.FirstOrDefault(i => i.Ean == (long)v["ean"] && i.Autorizada > 0);
                if (item == null) return Recusa(out resposta, 422, "PRODUTO", "Produto " + v["ean"] + " não autorizado na autorização " + sCodigo + ".");
                int qtde = (int)v["qtdeVendida"];
                if (qtde <= 0 || qtde > item.Autorizada) return Recusa(out resposta, 422, "QUANTIDADE", "Quantidade vendida de " + item.Ean + " fora da autorizada (" + item.Autorizada + ").");
            }
            var cupomVinculado = new StringBuilder();
            cupomVinculado.AppendLine("PREVSAUDE - " + Texto(aut.Plano["nome"]));
            cupomVinculado.AppendLine("BENEFICIARIO: " + Texto(aut.Beneficiario["nome"]));
            cupomVinculado.AppendLine("AUTORIZACAO: " + aut.Codigo);
            var itens = new JsonArray();
            foreach (JsonNode v in vendidos)
            {
                Item item = aut.Itens.First(i => i.Ean == (long)v["ean"]);
                item.Vendida = (int)v["qtdeVendida"];
                item.Situacao = "VENDIDO";
                cupomVinculado.AppendLine(item.Ean + " " + item.Vendida + " x " + item.PrecoVenda.ToString("0.00"));
                itens.Add(new JsonObject { ["ean"] = item.Ean, ["qtdeVendida"] = item.Vendida, ["situacao"] = item.Situacao });
            }
            aut.Estado = "FECHADA";
            aut.CodigoVenda = ProximaVenda++;
            resposta = new JsonObject { ["codigoVenda"] = aut.CodigoVenda, ["situacao"] = aut.Estado, ["cupomVinculado"] = cupomVinculado.ToString().Replace(Environment.NewLine, "\r\n"), ["itens"] = itens, ["mensagens"] = new JsonArray() };
            return 200;
        }

        static int Confirmar(JsonNode pedido, out JsonNode resposta)
        {
            string sCodigo = Texto(pedido["autorizacao"]);
            if (Texto(pedido["acesso"]?["usuario"]) != Usuario) return Recusa(out resposta, 403, "ACESSO", "Usuário do acesso não confere.");
            if (!Achar(sCodigo, out Autorizacao aut)) return Recusa(out resposta, 404, "AUTORIZACAO", "Autorização " + sCodigo + " não encontrada.");
            if (aut.Estado == "AUTORIZADA") return Recusa(out resposta, 422, "VENDA", "Venda da autorização " + sCodigo + " não foi fechada.");
            if (aut.Estado == "CONFIRMADA") return Recusa(out resposta, 409, "VENDA", "Venda da autorização " + sCodigo + " já foi confirmada.");
            string cartao = Texto(pedido["cartao"]), cpf = Texto(pedido["cpf"]);
            foreach (string id in new[] { cartao, cpf }.Where(s => s != ""))
                if (id != Texto(aut.Beneficiario["cartao"]) && id != Texto(aut.Beneficiario["cpf"]))
                    return Recusa(out resposta, 422, "BENEFICIARIO", "Cartão " + id + " não é do beneficiário da autorização " + sCodigo + ".");
            aut.Estado = "CONFIRMADA";
            resposta = new JsonObject { ["codigoVenda"] = aut.CodigoVenda, ["situacao"] = aut.Estado, ["mensagem"] = "Venda confirmada." };
            return 200;
        }

        static int Devolver(string sCodigo, JsonNode pedido, out JsonNode resposta)
        {
            if (!Achar(sCodigo, out Autorizacao aut)) return Recusa(out resposta, 404, "AUTORIZACAO", "Autorização " + sCodigo + " não encontrada.");
            if (aut.Estado == "AUTORIZADA") return Recusa(out resposta, 422, "VENDA", "Autorização " + sCodigo + " não tem venda.");
            JsonArray devolvidos = pedido["itens"] as JsonArray;
            if (devolvidos == null || devolvidos.Count == 0) return Recusa(out resposta, 422, "ITENS", "Nenhum produto a devolver.");
            var quantidades = new Dictionary<Item, int>();
            foreach (JsonNode d in devolvidos)
            {
                Item item = aut.Itens.FirstOrDefault(i => i.Ean == (long)d["ean"] && i.Vendida > 0);
                if (item == null) return Recusa(out resposta, 422, "PRODUTO", "Produto " + d["ean"] + " não foi vendido na autorização " + sCodigo + ".");
                quantidades[item] = (quantidades.TryGetValue(item, out int q) ? q : 0) + (int)d["qtdeDevolvida"];
                if ((int)d["qtdeDevolvida"] <= 0 || quantidades[item] > item.Vendida - item.Devolvida)
                    return Recusa(out resposta, 422, "QUANTIDADE", "Devolução de " + item.Ean + " maior que a quantidade vendida e não devolvida (" + (item.Vendida - item.Devolvida) + ").");
            }
            foreach (var par in quantidades)
            {
                par.Key.Devolvida += par.Value;
                par.Key.Situacao = par.Key.Devolvida == par.Key.Vendida ? "DEVOLVIDO" : "DEVOLVIDO PARCIAL";
            }
            resposta = new JsonObject { ["mensagem"] = "Devolução de " + quantidades.Values.Sum() + " unidade(s) da autorização " + sCodigo + " registrada." };
            return 200;
        }
    }
}
