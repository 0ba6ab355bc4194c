// Stand-in for the cloud bank-slip (boleto) service that 034 ClassCloud.GeraBoleto calls, for this
// project's tests and runs. It is no bank: it registers no slip anywhere and computes no digitable
// line or barcode. It listens on 127.0.0.1 (port from the command line, default 8787); the store's
// BOLETO/ENDERECO setting points the program at http://127.0.0.1:<port>.
//   dotnet BoletoApi.dll [port]
// POST /api/v1/boletos takes the form fields the program sends. It refuses a request without Basic
// authentication (401), with a missing or malformed field (400), or whose number the same account
// already used (409); a slip sent with no number (the checkout's) gets the account's next free one.
// Otherwise it answers 201 with the slip's token in Location and a one-page PDF that lists the
// fields it received, the number it issued among them. Every other address gets a 404 HTML page.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;

namespace BoletoApiStandIn
{
    static class Program
    {
        static readonly HashSet<string> Numeros = new HashSet<string>();

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8787;
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("Boleto API stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                try { Atender(ctx); }
                catch (Exception ex) { Responder(ctx.Response, 500, "application/json", Erro(500, ex.Message)); }
            }
        }

        static void Atender(HttpListenerContext ctx)
        {
            var req = ctx.Request;
            if (req.HttpMethod != "POST" || req.Url.AbsolutePath.TrimEnd('/') != "/api/v1/boletos")
            {
                Responder(ctx.Response, 404, "text/html; charset=utf-8", Encoding.UTF8.GetBytes(
                    "<html><body><h1>404</h1><p>" + WebUtility.HtmlEncode(req.HttpMethod + " " + req.Url.AbsolutePath) + " não existe.</p></body></html>"));
                return;
            }
            string conta = Usuario(req.Headers["Authorization"]);
            if (string.IsNullOrEmpty(conta))
            {
                Responder(ctx.Response, 401, "application/json", Erro(401, "Token da conta ausente ou inválido."));
                return;
            }
            string corpo;
            using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
            var campos = new List<KeyValuePair<string, string>>();
            foreach (string par in corpo.Split('&', StringSplitOptions.RemoveEmptyEntries))
            {
                int i = par.IndexOf('=');
                campos.Add(new KeyValuePair<string, string>(HttpUtility.UrlDecode(i < 0 ? par : par.Substring(0, i)), i < 0 ? "" : HttpUtility.UrlDecode(par.Substring(i + 1))));
            }
            Func<string, string> campo = n => campos.Where(c => c.Key == n).Select(c => c.Value).FirstOrDefault() ?? "";

            string falta = Validar(campo);
            if (falta != null)
            {
                Responder(ctx.Response, 400, "application/json", Erro(400, falta));
                return;
            }
            if (campo("boleto.numero") == "")
            {
                int n = 1;
                while (Numeros.Contains(conta + "|" + n)) n++;
                campos.RemoveAll(c => c.Key == "boleto.numero");
                campos.Add(new KeyValuePair<string, string>("boleto.numero", n.ToString()));
            }
            if (!Numeros.Add(conta + "|" + campo("boleto.numero")))
            {
                Responder(ctx.Response, 409, "application/json", Erro(409, "Conflito de dados, já existe um boleto com o mesmo número (" + campo("boleto.numero") + ")."));
                return;
            }
            string token = Guid.NewGuid().ToString("N");
            ctx.Response.AddHeader("Location", "/api/v1/boletos/" + token);
            Responder(ctx.Response, 201, "application/pdf", Pdf(new[] { "Boleto " + token }.Concat(campos.Select(c => c.Key + ": " + c.Value))));
        }

        /// <summary>The account token of a Basic authorization (user "token:token" style), or null.</summary>
        static string Usuario(string auth)
        {
            if (auth == null || !auth.StartsWith("Basic ")) return null;
            try
            {
                string par = Encoding.UTF8.GetString(Convert.FromBase64String(auth.Substring(6).Trim()));
                int i = par.IndexOf(':');
                return i > 0 ? par.Substring(0, i) : null;
            }
            catch (FormatException) { return null; }
        }

        /// <summary>The first problem of the slip's fields, or null when they will do.</summary>
        static string Validar(Func<string, string> campo)
        {
            var obrigatorios = new List<string> { "boleto.emissao", "boleto.vencimento", "boleto.documento", "boleto.titulo", "boleto.valor",
                "boleto.pagador.nome", "boleto.pagador.cprf", "boleto.pagador.endereco.cep", "boleto.pagador.endereco.uf", "boleto.pagador.endereco.localidade",
                "boleto.pagador.endereco.bairro", "boleto.pagador.endereco.logradouro", "boleto.pagador.endereco.numero" };
            if (campo("boleto.conta.token") == "")
                obrigatorios.AddRange(new[] { "boleto.conta.banco", "boleto.conta.agencia", "boleto.conta.numero", "boleto.conta.carteira",
                    "boleto.beneficiario.nome", "boleto.beneficiario.cprf", "boleto.beneficiario.endereco.cep", "boleto.beneficiario.endereco.uf" });
            foreach (string n in obrigatorios)
                if (campo(n).Trim() == "") return "Campo obrigatório não informado: " + n + ".";
            foreach (string n in new[] { "boleto.emissao", "boleto.vencimento" })
                if (!DateTime.TryParseExact(campo(n), "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out _)) return "Data inválida em " + n + ": " + campo(n) + ".";
            if (!decimal.TryParse(campo("boleto.valor"), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out decimal valor) || valor <= 0)
                return "Valor inválido: " + campo("boleto.valor") + ".";
            foreach (string n in new[] { "boleto.pagador.cprf", "boleto.beneficiario.cprf" })
                if (campo(n) != "" && !Regex.IsMatch(campo(n), @"^(\d{3}\.\d{3}\.\d{3}-\d{2}|\d{2}\.\d{3}\.\d{3}/\d{4}-\d{2})$")) return "CPF/CNPJ inválido em " + n + ": " + campo(n) + ".";
            foreach (string n in new[] { "boleto.pagador.endereco.cep", "boleto.beneficiario.endereco.cep" })
                if (campo(n) != "" && !Regex.IsMatch(campo(n), @"^\d{5}-\d{3}$")) return "CEP inválido em " + n + ": " + campo(n) + ".";
            return null;
        }

        static byte[] Erro(int status, string mensagem)
        {
            return Encoding.UTF8.GetBytes("{\"erro\":{\"status\":" + status + ",\"causas\":[{\"mensagem\":\"" + mensagem.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"}]}}");
        }

        /// <summary>A one-page PDF with one line of text for each of linhas.</summary>
        static byte[] Pdf(IEnumerable<string> linhas)
        {
            var texto = new StringBuilder("BT /F1 10 Tf 40 800 Td 14 TL\n");
            foreach (string l in linhas) texto.Append('(').Append(l.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") '\n");
            texto.Append("ET");
            var latin1 = Encoding.Latin1;
            var objetos = new[] {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                "<< /Length " + latin1.GetByteCount(texto.ToString()) + " >>\nstream\n" + texto + "\nendstream" };
            var pdf = new StringBuilder("%PDF-1.4\n");
            var posicoes = new List<int>();
            for (int i = 0; i < objetos.Length; i++)
            {
                posicoes.Add(latin1.GetByteCount(pdf.ToString()));
                pdf.Append(i + 1).Append(" 0 obj\n").Append(objetos[i]).Append("\nendobj\n");
            }
            int xref = latin1.GetByteCount(pdf.ToString());
            pdf.Append("xref\n0 ").Append(objetos.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (int p in posicoes) pdf.Append(p.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objetos.Length + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return latin1.GetBytes(pdf.ToString());
        }

        static void Responder(HttpListenerResponse resp, int status, string tipo, byte[] corpo)
        {
            resp.StatusCode = status;
            resp.ContentType = tipo;
            resp.ContentLength64 = corpo.Length;
            resp.OutputStream.Write(corpo, 0, corpo.Length);
            resp.Close();
        }
    }
}
