// Stand-in for the PIX provider's account API that 018 clsPIX_Matera calls through
// clsComunicarMatera, for this project's tests and runs. It is no bank: it opens no account
// anywhere. It listens on 127.0.0.1; the setting "URL" of the section "TEF <name>" (type 2, as
// 060 FormConfigTEF writes it) points the program at http://127.0.0.1:<port>/.
//   dotnet PixApi.dll [port] [access key] [secret key]     (default 8790)
// POST v1/accounts takes the JSON account request. It refuses a request whose Api-Access-Key is not
// the one it was started with, or whose Transaction-Hash is not the HMAC-SHA256 (secret key) of the
// externalIdentifier without braces followed by the client's tax id digits (401); one without the
// client's name or tax id (400); a tax id that already holds an account (409). Otherwise it answers
// 201 with the new account's id. Every other address gets 404.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.Json;

namespace PixApiStandIn
{
    static class Program
    {
        static readonly Dictionary<string, string> Contas = new Dictionary<string, string>();
        static readonly JsonSerializerOptions Json = new JsonSerializerOptions { Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8790;
            string chave = args.Length > 1 ? args[1] : "";
            string segredo = args.Length > 2 ? args[2] : "";
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("PIX API stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo;
                string corpo;
                try { codigo = Atender(ctx.Request, chave, segredo, out corpo); }
                catch (Exception ex) { codigo = 500; corpo = Erro(ex.Message); }
                byte[] dados = Encoding.UTF8.GetBytes(corpo);
                ctx.Response.StatusCode = codigo;
                ctx.Response.ContentType = "application/json";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        static int Atender(HttpListenerRequest req, string chave, string segredo, out string resposta)
        {
            if (req.HttpMethod != "POST" || req.Url.AbsolutePath.TrimEnd('/') != "/v1/accounts")
            {
                resposta = Erro(req.HttpMethod + " " + req.Url.AbsolutePath + " não existe.");
                return 404;
            }
            string corpo;
            using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
            using var json = JsonDocument.Parse(corpo);
            JsonElement raiz = json.RootElement, cliente, fiscal, valor;
            string nome = null, cpfCnpj = null, externo = raiz.TryGetProperty("externalIdentifier", out valor) ? valor.GetString() : "";
            if (raiz.TryGetProperty("client", out cliente))
            {
                if (cliente.TryGetProperty("name", out valor)) nome = valor.GetString();
                if (cliente.TryGetProperty("taxIdentifier", out fiscal) && fiscal.TryGetProperty("taxId", out valor)) cpfCnpj = valor.GetString();
            }
            string digitos = (cpfCnpj ?? "").Replace(".", "").Replace("/", "").Replace("-", "");
            if (req.Headers["Api-Access-Key"] != chave || req.Headers["Transaction-Hash"] != Hash(segredo, (externo ?? "").Trim('{', '}') + digitos))
            {
                resposta = Erro("Chave de acesso ou hash da transação inválidos.");
                return 401;
            }
            if (string.IsNullOrWhiteSpace(nome) || digitos.Length != 11 && digitos.Length != 14)
            {
                resposta = Erro("Nome e CPF/CNPJ do cliente são obrigatórios.");
                return 400;
            }
            lock (Contas)
            {
                if (Contas.ContainsKey(digitos))
                {
                    resposta = Erro("Já existe a conta " + Contas[digitos] + " para " + digitos + ".");
                    return 409;
                }
                string conta = (Contas.Count + 1).ToString("D8");
                Contas[digitos] = conta;
                resposta = JsonSerializer.Serialize(new { accountId = conta, externalIdentifier = externo, taxId = digitos, name = nome }, Json);
                return 201;
            }
        }

        static string Hash(string segredo, string texto)
        {
            using var hmac = new HMACSHA256(Encoding.UTF8.GetBytes(segredo));
            return Convert.ToHexString(hmac.ComputeHash(Encoding.UTF8.GetBytes(texto)));
        }

        static string Erro(string mensagem) => JsonSerializer.Serialize(new { error = mensagem }, Json);
    }
}
