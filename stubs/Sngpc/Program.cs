// Stand-in for the Anvisa SNGPC web service (controlled-drug bookkeeping) that 029 Gerar_XML calls
// through its SOAP client wsSNGPC.sngpc, for this project's tests and runs. It is no Anvisa: it
// keeps what it receives in memory only. It listens on 127.0.0.1 (port from the command line,
// default 8789, beside the SEFAZ stand-in's 8788); the part's setting Estoque_Controlado_wsSNGPC_sngpc
// points the program at http://127.0.0.1:<port>/sngpc.asmx, by default at this port.
//   dotnet Sngpc.dll [port] [email:senha ...]
// Logins: the pairs given on the command line; with none, any well-formed e-mail with a password.
// SOAP 1.1 document/literal operations (namespace urn:sngpc):
//   ValidarUsuario(email, senha)
//   EnviaArquivoSNGPC(email, senha, arquivo, hashIdentificacao): arquivo is a zip holding one SNGPC
//     XML (urn:sngpc-schema); the MD5 of the zip must be the hash; the XML's header and items are
//     validated, and the file is kept under its hash with the validation's result.
//   ConsultaDadosArquivoSNGPC(email, senha, cnpj, hashIdentificacao): the kept file's result as
//     <transmissaoSNGPC><cabecalho>…</cabecalho></transmissaoSNGPC>; MENSAGEMVALIDACAO is empty
//     when the file was valid.
// A request that is no SOAP call of these answers a SOAP fault.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace SngpcStandIn
{
    /// <summary>
    /// Main loads the name:password pairs into Usuarios and then answers requests one at a time on
    /// its own thread. Atender takes the first child of the SOAP Body as the operation and wraps
    /// the string that operation returns in &lt;Operation&gt;Response/&lt;Operation&gt;Result.
    /// Receber validates each file and keeps it in Recebidos under its uppercase MD5, and Consultar
    /// finds it there by hash and CNPJ. An exception in any request is answered as a SOAP fault
    /// with HTTP status 500.
    /// </summary>
    static class Program
    {
        const string Ns = "urn:sngpc";
        static readonly XNamespace Sngpc = "urn:sngpc-schema";
        static readonly Dictionary<string, string> Usuarios = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        static readonly Dictionary<string, Arquivo> Recebidos = new Dictionary<string, Arquivo>(StringComparer.OrdinalIgnoreCase);

        class Arquivo
        {
            public string Cnpj, Inicio, Fim, Mensagem;
            public DateTime Recebido;
        }

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8789;
            foreach (var par in args.Skip(1))
            {
                int i = par.IndexOf(':');
                if (i > 0) Usuarios[par.Substring(0, i)] = par.Substring(i + 1);
            }
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("SNGPC stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                try { Atender(ctx); }
                catch (Exception ex) { Responder(ctx.Response, 500, Falha(ex.Message)); }
            }
        }

        static void Atender(HttpListenerContext ctx)
        {
            XElement corpo;
            using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8))
                corpo = XDocument.Parse(leitor.ReadToEnd()).Root.Elements().First(e => e.Name.LocalName == "Body");
            XElement op = corpo.Elements().FirstOrDefault() ?? throw new InvalidDataException("Corpo SOAP vazio.");
            if (op.Name.NamespaceName != Ns) throw new InvalidDataException("Operação fora do namespace " + Ns + ".");
            Func<string, string> arg = n => (string)op.Element(XName.Get(n, Ns)) ?? "";
            string resultado;
            switch (op.Name.LocalName)
            {
                case "ValidarUsuario":
                    resultado = Login(arg("email"), arg("senha")) ? "Usuário validado com sucesso." : "Usuário ou senha inválidos.";
                    break;
                case "EnviaArquivoSNGPC":
                    resultado = Receber(arg("email"), arg("senha"), arg("arquivo"), arg("hashIdentificacao"));
                    break;
                case "ConsultaDadosArquivoSNGPC":
                    resultado = Consultar(arg("email"), arg("senha"), arg("cnpj"), arg("hashIdentificacao"));
                    break;
                default:
                    throw new InvalidDataException("Operação " + op.Name.LocalName + " desconhecida.");
            }
            var resposta = new XElement(XName.Get(op.Name.LocalName + "Response", Ns), new XElement(XName.Get(op.Name.LocalName + "Result", Ns), resultado));
            Responder(ctx.Response, 200, Envelope(resposta));
        }

        static bool Login(string email, string senha)
        {
            if (Usuarios.Count > 0) return Usuarios.TryGetValue(email, out var s) && s == senha;
            return Regex.IsMatch(email, @"^[^@\s]+@[^@\s]+\.[^@\s]+$") && senha.Length > 0;
        }

        static string Receber(string email, string senha, string base64, string hash)
        {
            if (!Login(email, senha)) return "Usuário ou senha inválidos.";
            byte[] zip;
            try { zip = Convert.FromBase64String(base64); }
            catch (FormatException) { return "Arquivo inválido: conteúdo não está em Base64."; }
            string md5 = string.Concat(MD5.HashData(zip).Select(b => b.ToString("X2")));
            if (!string.Equals(md5, hash.Trim(), StringComparison.OrdinalIgnoreCase)) return "Hash do arquivo não confere (calculado " + md5 + ").";
            if (Recebidos.ContainsKey(md5)) return "Arquivo já enviado anteriormente. Hash: " + md5;
            XDocument xml;
            try
            {
                using var arquivo = new ZipArchive(new MemoryStream(zip), ZipArchiveMode.Read);
                var xmls = arquivo.Entries.Where(e => e.Name.EndsWith(".xml", StringComparison.OrdinalIgnoreCase)).ToList();
                if (arquivo.Entries.Count != 1 || xmls.Count != 1) return "Arquivo inválido: o zip deve conter um único XML.";
                using var leitor = new StreamReader(xmls[0].Open(), Encoding.Latin1);
                xml = XDocument.Parse(leitor.ReadToEnd());
            }
            catch (InvalidDataException) { return "Arquivo inválido: não é um zip."; }
            catch (System.Xml.XmlException ex) { return "Arquivo inválido: XML mal formado (" + ex.Message + ")."; }

            var raiz = xml.Root;
            bool inventario = raiz.Name == Sngpc + "mensagemSNGPCInventario";
            if (!inventario && raiz.Name != Sngpc + "mensagemSNGPC") return "Arquivo inválido: raiz " + raiz.Name + " não é uma mensagem SNGPC.";
            var cab = raiz.Element(Sngpc + "cabecalho");
            if (cab == null) return "Arquivo inválido: sem cabeçalho.";
            var erros = new List<string>();
            string cnpj = (string)cab.Element(Sngpc + "cnpjEmissor") ?? "";
            if (!Regex.IsMatch(cnpj, @"^\d{14}$")) erros.Add("CNPJ do emissor inválido: '" + cnpj + "'.");
            string cpf = (string)cab.Element(Sngpc + "cpfTransmissor") ?? "";
            if (!Regex.IsMatch(cpf, @"^\d{11}$")) erros.Add("CPF do transmissor inválido: '" + cpf + "'.");
            string inicio = (string)cab.Element(Sngpc + (inventario ? "data" : "dataInicio")) ?? "";
            string fim = inventario ? inicio : (string)cab.Element(Sngpc + "dataFim") ?? "";
            bool dIni = DateTime.TryParseExact(inicio, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var dtIni);
            bool dFim = DateTime.TryParseExact(fim, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out var dtFim);
            if (!dIni || !dFim) erros.Add("Período de referência inválido: '" + inicio + "' a '" + fim + "'.");
            else if (dtIni > dtFim) erros.Add("Data inicial posterior à final.");
            var meds = raiz.Element(Sngpc + "corpo")?.Element(Sngpc + "medicamentos");
            if (meds == null) erros.Add("Corpo sem o bloco de medicamentos.");
            else
                foreach (var ms in meds.Descendants(Sngpc + "registroMSMedicamento"))
                {
                    if (!Regex.IsMatch(ms.Value, @"^\d{13}$")) erros.Add("Registro MS inválido: '" + ms.Value + "'.");
                    string qtd = (string)ms.Parent.Element(Sngpc + "quantidadeMedicamento") ?? "";
                    if (!int.TryParse(qtd, NumberStyles.None, CultureInfo.InvariantCulture, out int q) || q <= 0)
                        erros.Add("Quantidade inválida para o registro " + ms.Value + ": '" + qtd + "'.");
                }
            Recebidos[md5] = new Arquivo { Cnpj = cnpj, Inicio = inicio, Fim = fim, Recebido = DateTime.Now, Mensagem = string.Join("<br>", erros) };
            return "Arquivo recebido com sucesso.<br>Hash: " + md5;
        }

        static string Consultar(string email, string senha, string cnpj, string hash)
        {
            if (!Login(email, senha)) return "Usuário ou senha inválidos.";
            XElement cab;
            if (!Recebidos.TryGetValue(hash.Trim(), out var a) || a.Cnpj != cnpj.Trim())
                cab = new XElement("cabecalho", new XElement("CODIGOHASH", hash), new XElement("MENSAGEMVALIDACAO", "Arquivo não localizado para o CNPJ e o hash informados."));
            else
                cab = new XElement("cabecalho", new XElement("CODIGOHASH", hash.Trim().ToUpperInvariant()),
                    new XElement("DATATRANSMISSAO", a.Recebido.ToString("yyyy-MM-dd HH:mm:ss")), new XElement("DATAVALIDACAO", a.Recebido.ToString("yyyy-MM-dd HH:mm:ss")),
                    new XElement("INICIOREFERENCIA", a.Inicio), new XElement("FIMREFERENCIA", a.Fim), new XElement("MENSAGEMVALIDACAO", a.Mensagem));
            return new XElement("transmissaoSNGPC", cab).ToString(SaveOptions.DisableFormatting);
        }

        static XDocument Envelope(XElement conteudo)
        {
            XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
            return new XDocument(new XElement(soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", soap), new XElement(soap + "Body", conteudo)));
        }

        static XDocument Falha(string mensagem)
        {
            return Envelope(new XElement("{http://schemas.xmlsoap.org/soap/envelope/}Fault", new XElement("faultcode", "soap:Client"), new XElement("faultstring", mensagem)));
        }

        static void Responder(HttpListenerResponse resp, int status, XDocument doc)
        {
            byte[] dados = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + doc.ToString(SaveOptions.DisableFormatting));
            resp.StatusCode = status;
            resp.ContentType = "text/xml; charset=utf-8";
            resp.ContentLength64 = dados.Length;
            resp.OutputStream.Write(dados, 0, dados.Length);
            resp.Close();
        }
    }
}
