// Stand-in for the post office's SIGEP AtendeCliente SOAP service that 013 clsCorreios calls (through its
// proxy wsCorreios.AtendeClienteService), for this project's tests and runs. It posts nothing: it keeps a
// contract of its own and what the program sends it. It listens on 127.0.0.1 (port from the command
// line, default 8805); the URL of 014's Correios settings (FormConfigCorreios) points the program at
// http://127.0.0.1:<port>/SigepMasterJPA/AtendeClienteService/AtendeCliente (any path is served).
//   dotnet Correios.dll [port] [data folder]
// contrato.txt is the contract served (user, password, contract, posting card, the sender's CNPJ, its
// directorate and its services, each with the range of labels it issues from); ceps.txt the addresses
// the CEP look-up knows. Each is read from the data folder (default "data" beside the program), else
// from beside the program. In the data folder it keeps etiquetas.txt (each label issued: label,
// service id, date) and plps/<id>.xml (each posting list closed, its XML as received).
// Every call but consultaCEP must carry the contract's user and password, else a SOAP fault.
//   buscaCliente                   the contract's directorate and its card's services (contract and card must be its own)
//   getStatusCartaoPostagem        Ativo for its own card
//   solicitaEtiquetas              qtdEtiquetas labels of the service's range after those issued, answered
//                                  "first,last" with a blank for the check digit; the CNPJ must be the contract's
//   geraDigitoVerificadorEtiquetas each label's check digit
//   fechaPlpVariosServicos         labels issued here, in no other list, and the XML's objects (numero_etiqueta)
//                                  the same labels: the list is kept and its id answered
//   solicitaXmlPlp                 the XML of a list closed here, with its id in plp/id_plp
//   consultaCEP                    the address of ceps.txt (a fault when it has none)
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace CorreiosStandIn
{
    static class Program
    {
        static readonly XNamespace Ns = "http://cliente.bean.master.sigep.bsb.correios.com.br/";
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly int[] Pesos = { 8, 6, 4, 2, 3, 5, 9, 7 };
        static string Pasta;

        class Servico
        {
            public string Id, Codigo, Descricao, Prefixo;
            public long Inicio, Fim;
        }

        class Falha : Exception
        {
            public Falha(string mensagem) : base(mensagem) { }
        }

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8805;
            Pasta = args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "data");
            Directory.CreateDirectory(Path.Combine(Pasta, "plps"));
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("SIGEP stand-in listening on 127.0.0.1:" + port + ", data in " + Pasta);
            while (true)
            {
                var ctx = listener.GetContext();
                string corpo;
                using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) corpo = leitor.ReadToEnd();
                XElement resposta;
                int status = 200;
                string operacao = "?";
                try
                {
                    XElement chamada = XDocument.Parse(corpo).Root.Element(Soap + "Body").Elements().First();
                    operacao = chamada.Name.LocalName;
                    resposta = new XElement(Ns + (operacao + "Response"), new XAttribute(XNamespace.Xmlns + "ns2", Ns.NamespaceName), Atender(operacao, chamada));
                }
                catch (Exception ex)
                {
                    status = 500;
                    resposta = new XElement(Soap + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex is Falha ? ex.Message : "Erro: " + ex.Message));
                }
                Console.WriteLine(operacao + " -> " + status);
                var envelope = new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName), new XElement(Soap + "Body", resposta));
                byte[] dados = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + envelope.ToString(SaveOptions.DisableFormatting));
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        static object Atender(string operacao, XElement c)
        {
            string V(string nome) => ((string)c.Element(nome) ?? "").Trim();
            if (operacao == "consultaCEP")
            {
                string cep = V("cep");
                string[] e = File.ReadAllLines(Arquivo("ceps.txt"), Encoding.UTF8).Select(l => l.Split(';')).FirstOrDefault(l => l[0] == cep);
                if (e == null)
                    throw new Falha("CEP NAO ENCONTRADO");
                return new XElement("return", new XElement("bairro", e[3]), new XElement("cep", e[0]), new XElement("cidade", e[4]),
                    new XElement("complemento2", e[2]), new XElement("end", e[1]), new XElement("uf", e[5]));
            }
            var contrato = File.ReadAllLines(Arquivo("contrato.txt"), Encoding.UTF8).Where(l => l.Contains("=") && !l.StartsWith("#"))
                .Select(l => l.Split(new[] { '=' }, 2)).ToList();
            string C(string chave) => contrato.First(l => l[0] == chave)[1].Trim();
            var servicos = contrato.Where(l => l[0] == "servico").Select(l => l[1].Split(';'))
                .Select(s => new Servico { Id = s[0], Codigo = s[1], Descricao = s[2], Prefixo = s[3], Inicio = long.Parse(s[4]), Fim = long.Parse(s[5]) }).ToList();
            if (V("usuario") != C("usuario") || V("senha") != C("senha"))
                throw new Falha("Usuário ou senha inválidos.");
            string etiquetas = Path.Combine(Pasta, "etiquetas.txt");
            var emitidas = File.Exists(etiquetas) ? File.ReadAllLines(etiquetas).Select(l => l.Split('\t')).ToList() : new List<string[]>();
            switch (operacao)
            {
                case "buscaCliente":
                    if (V("idContrato") != C("contrato") || V("idCartaoPostagem") != C("cartao"))
                        throw new Falha("Contrato " + V("idContrato") + " ou cartão " + V("idCartaoPostagem") + " não pertence ao cliente.");
                    return new XElement("return", new XElement("contratos",
                        new XElement("cartoesPostagem", servicos.Select(s => new XElement("servicos", new XElement("codigo", s.Codigo), new XElement("descricao", s.Descricao), new XElement("id", s.Id)))),
                        new XElement("codigoDiretoria", C("diretoria"))));
                case "getStatusCartaoPostagem":
                    if (V("numeroCartaoPostagem") != C("cartao"))
                        throw new Falha("Cartão de postagem " + V("numeroCartaoPostagem") + " não encontrado.");
                    return new XElement("return", "Ativo");
                case "solicitaEtiquetas":
                    {
                        Servico s = servicos.FirstOrDefault(x => x.Id == V("idServico"));
                        if (s == null)
                            throw new Falha("Serviço " + V("idServico") + " não pertence ao contrato.");
                        if (V("identificador") != C("cnpj"))
                            throw new Falha("O CNPJ " + V("identificador") + " não é o do contrato.");
                        int qtd = int.Parse(V("qtdEtiquetas"));
                        long primeiro = s.Inicio + emitidas.Count(l => l[1] == s.Id);
                        if (qtd < 1 || primeiro + qtd - 1 > s.Fim)
                            throw new Falha("Não há " + qtd + " etiquetas disponíveis para o serviço " + s.Id + ".");
                        var novas = Enumerable.Range(0, qtd).Select(i => s.Prefixo + (primeiro + i).ToString("00000000") + " BR").ToList();
                        File.AppendAllLines(etiquetas, novas.Select(n => n + "\t" + s.Id + "\t" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")));
                        return new XElement("return", novas.First() + "," + novas.Last());
                    }
                case "geraDigitoVerificadorEtiquetas":
                    return c.Elements("etiquetas").Select(e => new XElement("return", Digito(((string)e).Trim())));
                case "fechaPlpVariosServicos":
                    {
                        if (V("cartaoPostagem") != C("cartao"))
                            throw new Falha("Cartão de postagem " + V("cartaoPostagem") + " não encontrado.");
                        var lista = c.Elements("listaEtiquetas").Select(e => ((string)e).Trim()).ToList();
                        var fechadas = Directory.GetFiles(Path.Combine(Pasta, "plps"), "*.xml").SelectMany(f => Objetos(File.ReadAllText(f, Encoding.Latin1))).ToList();
                        foreach (string e in lista)
                        {
                            if (!emitidas.Any(l => SemDigito(l[0]) == e))
                                throw new Falha("Etiqueta " + e + " não foi emitida para este cliente.");
                            if (fechadas.Contains(e))
                                throw new Falha("Etiqueta " + e + " já está em outra PLP.");
                        }
                        var objetos = Objetos(V("xml"));
                        if (lista.Count == 0 || objetos.Count != lista.Count || objetos.Except(lista).Any())
                            throw new Falha("As etiquetas do XML (" + string.Join(",", objetos) + ") não são as da lista (" + string.Join(",", lista) + ").");
                        long id = 1000001 + Directory.GetFiles(Path.Combine(Pasta, "plps"), "*.xml").Length;
                        File.WriteAllText(Path.Combine(Pasta, "plps", id + ".xml"), V("xml"), Encoding.Latin1);
                        return new XElement("return", id);
                    }
                case "solicitaXmlPlp":
                    {
                        string arquivo = Path.Combine(Pasta, "plps", V("idPlpMaster") + ".xml");
                        if (V("idPlpMaster") == "" || !File.Exists(arquivo))
                            throw new Falha("PLP " + V("idPlpMaster") + " não encontrada.");
                        XDocument plp = XDocument.Parse(File.ReadAllText(arquivo, Encoding.Latin1));
                        XElement cabecalho = plp.Root.Element("plp");
                        if (cabecalho != null)
                            cabecalho.SetElementValue("id_plp", V("idPlpMaster"));
                        return new XElement("return", plp.Root.ToString(SaveOptions.DisableFormatting));
                    }
            }
            throw new Falha("Operação " + operacao + " não atendida.");
        }

        static string Arquivo(string nome) =>
            File.Exists(Path.Combine(Pasta, nome)) ? Path.Combine(Pasta, nome) : Path.Combine(AppContext.BaseDirectory, nome);

        /// <summary>The labels of a posting list's XML, without their check digit, as the list of labels carries them.</summary>
        static List<string> Objetos(string xml) =>
            XDocument.Parse(xml).Root.Elements("objeto_postal").Select(o => ((string)o.Element("numero_etiqueta") ?? "").Trim())
                .Select(e => e.Length == 13 ? e.Remove(10, 1) : e).ToList();

        static string SemDigito(string etiqueta) => etiqueta.Replace(" ", "");

        /// <summary>The check digit of a label's eight-digit number: weights 8 6 4 2 3 5 9 7, remainder of 11 (0 gives 5, 1 gives 0).</summary>
        static int Digito(string etiqueta)
        {
            string numero = etiqueta.Substring(2, 8);
            if (!numero.All(char.IsDigit))
                throw new Falha("Etiqueta inválida: " + etiqueta);
            int resto = numero.Select((d, i) => (d - '0') * Pesos[i]).Sum() % 11;
            return resto == 0 ? 5 : resto == 1 ? 0 : 11 - resto;
        }
    }
}
