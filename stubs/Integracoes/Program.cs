// Stand-in for the partner services that 057's integrations send to (Conciliadora, SolleNix, WSRalsaNex)
// and for Yandeh's API (057 ClassYandeh: VALNEVIK's integration, 060's token), for this project's tests
// and runs. It listens on 127.0.0.1 (port from the command line, default 8801) and keeps what it is sent
// in a folder per service under its data folder (default: Integracoes under the current folder).
//   dotnet Integracoes.dll [port] [data folder] [key]
// The key (default "chave") is the store's key at the services that issue one: a call with another answers
// as each service refuses.
// Conciliadora (URL setting http://127.0.0.1:<port>/conciliadora/):
// - POST .../api/EnvioVendaSistema : multipart fields senha (the key), idEmpresa and file (the XML lot:
//   cabecalho Empresa/Lote/..., registro...). Kept as Conciliadora/<idEmpresa>/<Lote>.xml (a resent lot
//   replaces it); answers {Codigo, Mensagem, XMLErros}: a header of another company, or a payment whose
//   instalments don't add up to its TotalVenda, are errors and the lot is not kept.
// - GET  .../api/Produtos : header Authorization (the key); {"value": the list in Conciliadora/Produtos.json,
//   [{"Codigo","Nome","Modalidade"}], made empty at the first start, where a user puts the service's products}.
// SolleNix (URL setting http://127.0.0.1:<port>/sollenix/):
// - POST .../envia : "Authorization: Bearer <key>", body {cnpj, tipo, dados:[...]}, tipo dados_vendas,
//   dados_compras, dados_estoque or dados_contas_pagar; each record is kept by its id in
//   SolleNix/<cnpj>/<tipo>.json; {"message":"<n> registro(s) de <tipo> recebido(s) com sucesso; <total> no total"}.
// WSRalsaNex (URL setting http://127.0.0.1:<port>/RalsaNex.asmx, the program's default):
// - SOAP 1.1 inserir_sellout / inserir_sellin (namespace http://tempuri.org/), sToken the key, else a SOAP
//   fault; each item kept by its keys in WSRalsaNex/<cnpj_estabelecimento>/<sellout|sellin>.json; the result
//   says how many items that store holds.
// Yandeh (ENDERECO setting, and 060's token address, http://127.0.0.1:<port>/yandeh/):
// - POST .../CLIENTS : body {name, ...} with any Authorization; issues that client's authkey, kept in
//   Yandeh/clients.json (a known name keeps its key); {"authkey": key}.
// - POST customers, products, product, sellins, sellin, sellouts, sellout; PUT inventorys, inventory: the
//   Authorization must be an authkey issued here, else 401 "OPERAÇÃO NÃO REALIZADA"; the body (a JSON
//   object or array) is added to Yandeh/<client name>/<operation>.json; {"message", "received", "total"}.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.Json.Nodes;
using System.Xml.Linq;

namespace IntegracoesStandIn
{
    static class Program
    {
        static string Pasta;
        static string Chave;
        static readonly object Trava = new object();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8801;
            Pasta = Path.GetFullPath(args.Length > 1 ? args[1] : "Integracoes");
            Chave = args.Length > 2 ? args[2] : "chave";
            Directory.CreateDirectory(Path.Combine(Pasta, "Conciliadora"));
            if (!File.Exists(Path.Combine(Pasta, "Conciliadora", "Produtos.json"))) File.WriteAllText(Path.Combine(Pasta, "Conciliadora", "Produtos.json"), "[]");
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Integrations stand-in listening on 127.0.0.1:" + port + ", data in " + Pasta);
            while (true)
            {
                var ctx = listener.GetContext();
                try { lock (Trava) Atender(ctx); }
                catch (Exception ex) { Responder(ctx.Response, 500, new JsonObject { ["message"] = ex.Message }); }
            }
        }

        static void Atender(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            byte[] corpo;
            using (var ms = new MemoryStream()) { req.InputStream.CopyTo(ms); corpo = ms.ToArray(); }
            string[] partes = req.Url.AbsolutePath.Trim('/').Split('/');
            string servico = partes[0].ToLowerInvariant(), rota = req.HttpMethod + " " + partes.Last();
            if (servico == "conciliadora" && rota == "POST EnvioVendaSistema") Conciliadora(req, corpo, ctx.Response);
            else if (servico == "conciliadora" && rota == "GET Produtos")
            {
                if (req.Headers["Authorization"] != Chave) Responder(ctx.Response, 401, new JsonObject { ["Message"] = "Authorization has been denied for this request." });
                else Responder(ctx.Response, 200, new JsonObject { ["value"] = JsonNode.Parse(File.ReadAllText(Path.Combine(Pasta, "Conciliadora", "Produtos.json"))) });
            }
            else if (servico == "sollenix" && rota == "POST envia") SolleNix(req, corpo, ctx.Response);
            else if (partes.Last().EndsWith(".asmx", StringComparison.OrdinalIgnoreCase) && req.HttpMethod == "POST") RalsaNex(corpo, ctx.Response);
            else if (servico == "yandeh" && partes.Length == 2) Yandeh(req, partes[1], corpo, ctx.Response);
            else Responder(ctx.Response, 404, new JsonObject { ["message"] = req.HttpMethod + " " + req.Url.AbsolutePath + " não existe." });
        }

        static void Conciliadora(HttpListenerRequest req, byte[] corpo, HttpListenerResponse resp)
        {
            var campos = Multipart(req.ContentType, corpo);
            campos.TryGetValue("senha", out string senha);
            campos.TryGetValue("idEmpresa", out string empresa);
            if (senha != Chave) { Responder(resp, 401, Retorno(1, "Senha ou empresa inválida.", null)); return; }
            if (!campos.TryGetValue("file", out string xml)) { Responder(resp, 400, Retorno(2, "Arquivo não enviado.", null)); return; }
            var doc = XDocument.Parse(xml);
            var cab = doc.Root.Element("cabecalho");
            string lote = (string)cab?.Element("Lote") ?? "";
            if ((string)cab?.Element("Empresa") != empresa) { Responder(resp, 200, Retorno(3, "Lote " + lote + " de outra empresa: " + (string)cab?.Element("Empresa"), null)); return; }
            var erros = new JsonArray();
            var registros = doc.Root.Elements("registro").ToList();
            foreach (var pagamento in registros.GroupBy(r => (string)r.Element("IdentificadorPagamento")))
            {
                decimal soma = pagamento.Sum(r => Valor(r, "ValorVendaParcela")), total = Valor(pagamento.First(), "TotalVenda");
                if (soma != total)
                    erros.Add(new JsonObject { ["Linha"] = registros.IndexOf(pagamento.First()) + 1, ["Erro"] = "Parcelas do pagamento " + pagamento.Key + " somam " + soma + ", não " + total + ".", ["Critico"] = true });
            }
            if (erros.Count == 0)
            {
                string dir = Path.Combine(Pasta, "Conciliadora", empresa);
                Directory.CreateDirectory(dir);
                doc.Save(Path.Combine(dir, lote + ".xml"));
            }
            Responder(resp, 200, Retorno(erros.Count == 0 ? 0 : 4, erros.Count == 0 ? "Lote " + lote + " recebido: " + registros.Count + " registro(s)." : "Lote " + lote + " recusado.", erros));
        }

        static decimal Valor(XElement r, string nome) => decimal.Parse((string)r.Element(nome) ?? "0", System.Globalization.CultureInfo.InvariantCulture);

        static JsonObject Retorno(int codigo, string mensagem, JsonArray erros) => new JsonObject { ["Codigo"] = codigo, ["Mensagem"] = mensagem, ["XMLErros"] = erros ?? new JsonArray() };

        // The parts of a multipart/form-data body, by name; a file's content read as UTF-8.
        static Dictionary<string, string> Multipart(string contentType, byte[] corpo)
        {
            var campos = new Dictionary<string, string>();
            string limite = "--" + (contentType ?? "").Split(';').Select(p => p.Trim()).Where(p => p.StartsWith("boundary=")).Select(p => p.Substring(9).Trim('"')).FirstOrDefault();
            string texto = Encoding.Latin1.GetString(corpo);
            foreach (string parte in texto.Split(limite).Skip(1))
            {
                int fim = parte.IndexOf("\r\n\r\n");
                if (fim < 0) continue;
                string cabecalho = parte.Substring(0, fim), valor = parte.Substring(fim + 4);
                if (valor.EndsWith("\r\n")) valor = valor.Substring(0, valor.Length - 2);
                int n = cabecalho.IndexOf("name=\"");
                if (n < 0) continue;
                string nome = cabecalho.Substring(n + 6, cabecalho.IndexOf('"', n + 6) - n - 6);
                campos[nome] = Encoding.UTF8.GetString(Encoding.Latin1.GetBytes(valor)).TrimStart('\uFEFF');
            }
            return campos;
        }

        static readonly Dictionary<string, string> IdSolleNix = new Dictionary<string, string>
        {
            ["dados_vendas"] = "id_vendas", ["dados_compras"] = "id_compra", ["dados_estoque"] = "cod_barra", ["dados_contas_pagar"] = "chave_pagar"
        };

        static void SolleNix(HttpListenerRequest req, byte[] corpo, HttpListenerResponse resp)
        {
            if (req.Headers["Authorization"] != "Bearer " + Chave) { Responder(resp, 401, new JsonObject { ["message"] = "Token inválido." }); return; }
            var envio = JsonNode.Parse(Encoding.UTF8.GetString(corpo)).AsObject();
            string cnpj = (string)envio["cnpj"] ?? "", tipo = (string)envio["tipo"] ?? "";
            if (!IdSolleNix.TryGetValue(tipo, out string id) || cnpj.Length != 14 || !cnpj.All(char.IsDigit) || !(envio["dados"] is JsonArray dados))
            {
                Responder(resp, 400, new JsonObject { ["message"] = "Envio inválido: cnpj '" + cnpj + "', tipo '" + tipo + "'." });
                return;
            }
            int total = Guardar(Path.Combine(Pasta, "SolleNix", cnpj, tipo + ".json"), dados, r => (string)r[id]);
            Responder(resp, 200, new JsonObject { ["message"] = dados.Count + " registro(s) de " + tipo + " recebido(s) com sucesso; " + total + " no total." });
        }

        // Adds the records to the JSON array in sArquivo, one with the same key replacing the one kept; the count kept.
        static int Guardar(string arquivo, JsonArray novos, Func<JsonNode, string> chave)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(arquivo));
            var lista = File.Exists(arquivo) ? JsonNode.Parse(File.ReadAllText(arquivo)).AsArray() : new JsonArray();
            foreach (var r in novos)
            {
                if (chave != null)
                {
                    var antes = lista.FirstOrDefault(a => chave(a) == chave(r));
                    if (antes != null) lista.Remove(antes);
                }
                lista.Add(r?.DeepClone());
            }
            File.WriteAllText(arquivo, lista.ToJsonString(new System.Text.Json.JsonSerializerOptions { WriteIndented = true, Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping }));
            return lista.Count;
        }

        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/", Tempuri = "http://tempuri.org/";

        static void RalsaNex(byte[] corpo, HttpListenerResponse resp)
        {
            var chamada = XDocument.Parse(Encoding.UTF8.GetString(corpo)).Root.Element(Soap + "Body").Elements().First();
            string metodo = chamada.Name.LocalName;
            if (chamada.Name.Namespace != Tempuri || (metodo != "inserir_sellout" && metodo != "inserir_sellin"))
            {
                Soap500(resp, "soap:Client", "Método desconhecido: " + chamada.Name);
                return;
            }
            if ((string)chamada.Element(Tempuri + "sToken") != Chave) { Soap500(resp, "soap:Client", "Token inválido."); return; }
            var item = new JsonObject();
            foreach (var e in chamada.Elements().Where(e => e.Name.LocalName != "sToken")) item[e.Name.LocalName] = (string)e;
            string cnpj = (string)item["cnpj_estabelecimento"] ?? "";
            string[] chaves = metodo == "inserir_sellout" ? new[] { "data_movimento", "registro", "maquina", "registro_item" } : new[] { "nro_nota", "serie_nota", "cnpj_fornecedor", "ean", "preco_bruto" };
            string tipo = metodo.Substring(8);
            int total = Guardar(Path.Combine(Pasta, "WSRalsaNex", cnpj, tipo + ".json"), new JsonArray(item), r => string.Join("|", chaves.Select(c => (string)r[c])));
            var env = new XDocument(new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(Tempuri + (metodo + "Response"),
                    new XElement(Tempuri + (metodo + "Result"), "OK: " + total + " item(ns) de " + tipo + " do estabelecimento " + cnpj)))));
            Enviar(resp, 200, "text/xml; charset=utf-8", env.Declaration + env.ToString(SaveOptions.DisableFormatting));
        }

        static void Soap500(HttpListenerResponse resp, string codigo, string texto)
        {
            var env = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(Soap + "Fault", new XElement("faultcode", codigo), new XElement("faultstring", texto))));
            Enviar(resp, 500, "text/xml; charset=utf-8", env.ToString(SaveOptions.DisableFormatting));
        }

        static readonly string[] OperacoesYandeh = { "POST customers", "POST products", "POST product", "POST sellins", "POST sellin", "POST sellouts", "POST sellout", "PUT inventorys", "PUT inventory" };

        static void Yandeh(HttpListenerRequest req, string operacao, byte[] corpo, HttpListenerResponse resp)
        {
            string arqClientes = Path.Combine(Pasta, "Yandeh", "clients.json");
            Directory.CreateDirectory(Path.GetDirectoryName(arqClientes));
            var clientes = File.Exists(arqClientes) ? JsonNode.Parse(File.ReadAllText(arqClientes)).AsObject() : new JsonObject();
            string auth = req.Headers["Authorization"] ?? "";
            if (req.HttpMethod == "POST" && operacao.ToUpperInvariant() == "CLIENTS")
            {
                string nome = (string)JsonNode.Parse(Encoding.UTF8.GetString(corpo))["name"] ?? "";
                if (auth == "" || nome == "") { Responder(resp, 401, new JsonObject { ["message"] = "OPERAÇÃO NÃO REALIZADA: cliente sem nome ou sem autorização." }); return; }
                if (clientes[nome] == null)
                {
                    clientes[nome] = Guid.NewGuid().ToString("N");
                    File.WriteAllText(arqClientes, clientes.ToJsonString());
                }
                Responder(resp, 200, new JsonObject { ["name"] = nome, ["authkey"] = (string)clientes[nome] });
                return;
            }
            if (!OperacoesYandeh.Contains(req.HttpMethod + " " + operacao)) { Responder(resp, 404, new JsonObject { ["message"] = "OPERAÇÃO NÃO REALIZADA: " + req.HttpMethod + " " + operacao + " não existe." }); return; }
            string cliente = clientes.Where(c => (string)c.Value == auth && auth != "").Select(c => c.Key).FirstOrDefault();
            if (cliente == null) { Responder(resp, 401, new JsonObject { ["message"] = "OPERAÇÃO NÃO REALIZADA: token inválido." }); return; }
            var dados = JsonNode.Parse(Encoding.UTF8.GetString(corpo));
            var lista = dados is JsonArray a ? a : new JsonArray(dados.DeepClone());
            int total = Guardar(Path.Combine(Pasta, "Yandeh", cliente, operacao + ".json"), lista, null);
            Responder(resp, 200, new JsonObject { ["message"] = "Operação realizada: " + operacao, ["received"] = lista.Count, ["total"] = total });
        }

        static void Responder(HttpListenerResponse resp, int status, JsonObject json) =>
            Enviar(resp, status, "application/json; charset=utf-8", json.ToJsonString(new System.Text.Json.JsonSerializerOptions { Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping }));

        static void Enviar(HttpListenerResponse resp, int status, string tipo, string texto)
        {
            byte[] dados = Encoding.UTF8.GetBytes(texto);
            resp.StatusCode = status;
            resp.ContentType = tipo;
            resp.ContentLength64 = dados.Length;
            resp.OutputStream.Write(dados, 0, dados.Length);
            resp.Close();
        }
    }
}
