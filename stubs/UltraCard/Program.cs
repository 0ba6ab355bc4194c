// Stand-in for the UltraCard / Omega authorisation service (PBM "U" and "O") that 069 clsUltraCard
// calls through the SOAP proxy wsUltraCardV2.AutorizadorV2WSService (rpc/encoded), for this
// project's tests and runs. It is no authoriser: it holds a small register of its own (three cards,
// three product groups) and the transactions made against it, in memory, for as long as it runs,
// and writes each answer as a line of its record file. It listens on 127.0.0.1; the setting "URL"
// of the section "UltraCard" (or "Omega"), as 069 FormConfigPBM saves it, points the program at
// http://127.0.0.1:<port>/, with the store's code and password it was started with.
//   dotnet UltraCard.dll [port] [store code:password] [record file]   (default 8811 900:SENHA_TESTE UltraCard.txt)
// Operations, each refused with a SOAP fault "ValidacaoException: <message>" (the text the program
// shows) for another store or password, an unknown card or transaction:
//   executarConsultarTabelaGruposProduto  the groups (id, description) the store's lines are related to.
//   executarConsultarCliente  a known, unblocked card's holder, limit and balance.
//   executarSolicitarAutorizacao  a known, unblocked card; each product gets its group's discount on
//                  the store's gross price (status 0) or, outside any group with a discount, none
//                  (status 1); answers a new pre-authorisation number and whether the card asks for its password.
//   executarConfirmarVenda   the pre-authorisation, its card and password, a total within the
//                  card's balance: the sale under a new authorisation number, with receipt lines.
//   executarEncerrarTransacao  closes a confirmed sale (the balance is debited then).
//   executarCancelarTransacao  cancels a sale not yet cancelled (a closed one gives the amount back);
//                  sucesso false for a number it never issued or one already cancelled.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace UltraCardStandIn
{
    class Cartao { public string Numero, Nome, Senha; public bool Liberado; public decimal Limite, Saldo; }
    class Transacao { public string Pre, Nsu, Cartao, Estado = "PRE-AUTORIZADA", Cupom; public decimal Valor; }
    class Recusa : Exception { public Recusa(string msg) : base(msg) { } }

    static class Program
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance", Enc = "http://schemas.xmlsoap.org/soap/encoding/",
            Env = "http://schemas.xmlsoap.org/soap/envelope/", Bean = "urn:bean.service.ultracard.ultramax.com.br",
            Resp = "http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS";
        static string Codigo = "900", Senha = "SENHA_TESTE", Registro = "UltraCard.txt";
        static int Proximo = 500001;
        static readonly Dictionary<string, Transacao> Transacoes = new Dictionary<string, Transacao>();

        static readonly Cartao[] Cartoes =
        {
            new Cartao { Numero = "6300000000000017", Nome = "MARIA DA SILVA", Liberado = true, Limite = 500m, Saldo = 500m },
            new Cartao { Numero = "6300000000000025", Nome = "JOSE PEREIRA", Liberado = true, Senha = "1234", Limite = 300m, Saldo = 300m },
            new Cartao { Numero = "6300000000000033", Nome = "ANA SOUZA", Liberado = false, Limite = 200m, Saldo = 200m },
        };
        static readonly (int Id, string Descricao, decimal Desconto)[] Grupos = { (1, "GENERICOS", 20m), (2, "REFERENCIA", 10m), (3, "PERFUMARIA", 0m) };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8811;
            if (args.Length > 1 && args[1].Contains(":")) { Codigo = args[1].Split(':')[0]; Senha = args[1].Substring(Codigo.Length + 1); }
            if (args.Length > 2) Registro = args[2];
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("UltraCard stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo = 200;
                XElement conteudo;
                try
                {
                    XDocument doc;
                    using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) doc = XDocument.Parse(leitor.ReadToEnd());
                    XElement corpo = doc.Descendants(Env + "Body").First();
                    XElement operacao = corpo.Elements().First(e => e.Attribute("id") == null);
                    Func<string, XElement> parte = nome => Ref(corpo, operacao.Elements().FirstOrDefault(e => e.Name.LocalName == nome));
                    XElement estab = parte("estabelecimento");
                    string nome = operacao.Name.LocalName;
                    XElement retorno;
                    lock (Transacoes)
                    {
                        if (Txt(corpo, estab, "codigo") != Codigo || Txt(corpo, estab, "senha") != Senha) throw new Recusa("Estabelecimento ou Senha Inválidos");
                        retorno = Atender(nome, corpo, operacao.Elements().Where(e => e.Name.LocalName != "estabelecimento").Select(e => Ref(corpo, e)).FirstOrDefault());
                        Anotar(Txt(corpo, estab, "nomeAdministradora") + " " + nome + " " + string.Join(" ", operacao.Elements().Select(e => Ref(corpo, e)).SelectMany(e => e.Elements()).Where(e => !e.HasElements && e.Attribute("href") == null && !e.Name.LocalName.StartsWith("senha")).Select(e => e.Name.LocalName + "=" + e.Value)) + " -> " + string.Join(" ", retorno.Elements().Where(e => !e.HasElements).Select(e => e.Name.LocalName + "=" + e.Value)));
                    }
                    conteudo = new XElement(Resp + (nome + "Response"), new XAttribute(XNamespace.Xmlns + "ns1", Resp.NamespaceName), retorno);
                }
                catch (Exception ex)
                {
                    codigo = 500;
                    string msg = ex is Recusa ? "ValidacaoException: " + ex.Message : ex.Message;
                    Anotar("RECUSA " + msg);
                    conteudo = new XElement(Env + "Fault", new XElement("faultcode", "soapenv:Server"), new XElement("faultstring", msg));
                }
                var env = new XElement(Env + "Envelope", new XAttribute(XNamespace.Xmlns + "soapenv", Env.NamespaceName), new XAttribute(XNamespace.Xmlns + "xsi", Xsi.NamespaceName),
                    new XAttribute(XNamespace.Xmlns + "xsd", "http://www.w3.org/2001/XMLSchema"), new XAttribute(XNamespace.Xmlns + "soapenc", Enc.NamespaceName),
                    new XAttribute(XNamespace.Xmlns + "ns2", Bean.NamespaceName),
                    new XElement(Env + "Body", new XAttribute(Env + "encodingStyle", Enc.NamespaceName), conteudo));
                byte[] dados = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>" + env.ToString(SaveOptions.DisableFormatting));
                ctx.Response.StatusCode = codigo;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        // An encoded part is either written in place or a reference (href="#id") to a body element with that id.
        static XElement Ref(XElement corpo, XElement e)
        {
            string href = (string)e?.Attribute("href");
            return href == null ? e : corpo.Elements().First(x => (string)x.Attribute("id") == href.Substring(1));
        }
        static string Txt(XElement corpo, XElement e, string campo)
        {
            XElement f = Ref(corpo, e?.Elements().FirstOrDefault(x => x.Name.LocalName == campo));
            return f == null || (string)f.Attribute(Xsi + "nil") == "true" ? "" : f.Value.Trim();
        }
        static decimal Num(XElement corpo, XElement e, string campo) => decimal.TryParse(Txt(corpo, e, campo), NumberStyles.Float, Inv, out decimal d) ? d : 0m;

        static void Anotar(string linha) => File.AppendAllText(Registro, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", Inv) + " " + linha + Environment.NewLine);

        static XElement Campo(string nome, object valor)
        {
            string tipo = valor is bool ? "boolean" : valor is int ? "int" : valor is long ? "long" : valor is decimal ? "double" : "string";
            string texto = valor is bool b ? (b ? "true" : "false") : Convert.ToString(valor, Inv);
            return new XElement(nome, new XAttribute(Xsi + "type", "xsd:" + tipo), texto);
        }
        static XElement Retorno(string operacao, string tipo, params object[] campos) =>
            new XElement(operacao + "Return", new XAttribute(Xsi + "type", "ns2:" + tipo), campos);
        static XElement Lista(string nome, string tipo, ICollection<XElement> itens) =>
            new XElement(nome, new XAttribute(Xsi + "type", "soapenc:Array"), new XAttribute(Enc + "arrayType", (tipo.StartsWith("xsd:") ? tipo : "ns2:" + tipo) + "[" + itens.Count + "]"), itens);

        static Cartao CartaoDe(string numero)
        {
            Cartao c = Cartoes.FirstOrDefault(x => x.Numero == numero) ?? throw new Recusa("Cartão " + numero + " Não Cadastrado");
            if (!c.Liberado) throw new Recusa("Cartão " + numero + " Bloqueado");
            return c;
        }
        static Transacao TransacaoDe(string nsu, Func<Transacao, string> numero) =>
            Transacoes.Values.FirstOrDefault(t => numero(t) == nsu) ?? throw new Recusa("Transação " + nsu + " Não Encontrada");

        static XElement Atender(string operacao, XElement corpo, XElement req)
        {
            switch (operacao)
            {
                case "executarConsultarTabelaGruposProduto":
                    return Retorno(operacao, "ConsultarTabelaGruposProdutoResponse", Lista("gruposProduto", "GrupoProduto",
                        Grupos.Select(g => new XElement("item", new XAttribute(Xsi + "type", "ns2:GrupoProduto"), Campo("descricao", g.Descricao), Campo("id", g.Id))).ToList()));
                case "executarConsultarCliente":
                {
                    Cartao c = CartaoDe(Txt(corpo, req, "codigoCliente"));
                    return Retorno(operacao, "ConsultaClienteResponse", Campo("codigoCliente", c.Numero), Campo("integradoFidelidade", false), Campo("limite", c.Limite),
                        Campo("nomeCliente", c.Nome), Campo("numeroMaximoParcelas", 1), Campo("saldoDisponivel", c.Saldo));
                }
                case "executarSolicitarAutorizacao":
                {
                    Cartao c = CartaoDe(Txt(corpo, req, "codigoCliente"));
                    var t = new Transacao { Pre = (Proximo++).ToString(Inv), Cartao = c.Numero };
                    var itens = new List<XElement>();
                    XElement produtos = Ref(corpo, req.Elements().FirstOrDefault(e => e.Name.LocalName == "produtos"));
                    foreach (XElement p in produtos?.Elements().Select(e => Ref(corpo, e)) ?? Enumerable.Empty<XElement>())
                    {
                        decimal bruto = Num(corpo, p, "precoBrutoLoja"), qtde = Num(corpo, p, "quantidade");
                        string grupo = Txt(corpo, p, "idGrupoProduto");
                        decimal desconto = Grupos.Where(g => g.Id.ToString(Inv) == grupo).Select(g => g.Desconto).FirstOrDefault();
                        decimal liquido = Math.Round(bruto * (100m - desconto) / 100m, 2), subtotal = Math.Round(liquido * qtde, 2);
                        t.Valor += subtotal;
                        itens.Add(new XElement("item", new XAttribute(Xsi + "type", "ns2:ProdutoV2"),
                            Campo("codigoBarra", long.Parse(Txt(corpo, p, "codigoBarra"), Inv)), Campo("descricao", Txt(corpo, p, "descricao")),
                            Campo("idGrupoProduto", int.TryParse(grupo, out int g) ? g : 0), Campo("porcentagemDesconto", desconto),
                            Campo("precoBrutoLoja", bruto), Campo("precoLiquidoFinal", liquido), Campo("precoLiquidoLoja", liquido), Campo("quantidade", qtde),
                            Campo("statusProduto", desconto > 0 ? 0 : 1), Campo("subTotalLiquidoAdministradora", subtotal),
                            Campo("subTotalLiquidoFinal", subtotal), Campo("subTotalLiquidoLoja", subtotal)));
                    }
                    if (itens.Count == 0) throw new Recusa("Nenhum Produto Informado");
                    Transacoes[t.Pre] = t;
                    return Retorno(operacao, "AutorizacaoResponseV2", Campo("nsuPreAutorizacao", t.Pre), Campo("pedirSenha", c.Senha != null), Lista("produtos", "ProdutoV2", itens));
                }
                case "executarConfirmarVenda":
                {
                    Transacao t = TransacaoDe(Txt(corpo, req, "nsuPreAutorizacao"), x => x.Estado == "PRE-AUTORIZADA" ? x.Pre : null);
                    Cartao c = CartaoDe(Txt(corpo, req, "codigoCliente"));
                    if (c.Numero != t.Cartao) throw new Recusa("Cartão Diferente da Pré-Autorização");
                    if (c.Senha != null && Txt(corpo, req, "senhaCliente") != c.Senha) throw new Recusa("Senha Inválida");
                    decimal valor = Num(corpo, req, "valorTotalVenda");
                    if (valor > c.Saldo) throw new Recusa("Saldo Insuficiente");
                    t.Valor = valor;
                    t.Cupom = Txt(corpo, req, "numeroCupomFiscal");
                    t.Nsu = (Proximo++).ToString(Inv);
                    t.Estado = "VENDIDA";
                    var linhas = new List<XElement> { Campo("item", "AUTORIZACAO " + t.Nsu), Campo("item", "CARTAO " + c.Numero + " " + c.Nome), Campo("item", "VALOR " + valor.ToString("0.00", Inv)) };
                    return Retorno(operacao, "ConfirmarVendaResponseV2", Lista("linhasComprovante", "xsd:string", linhas), Campo("nsuAutorizacao", t.Nsu), Campo("nsuPreAutorizacao", t.Pre));
                }
                case "executarEncerrarTransacao":
                {
                    Transacao t = TransacaoDe(Txt(corpo, req, "nsuAutorizacao"), x => x.Estado == "VENDIDA" ? x.Nsu : null);
                    Cartoes.First(c => c.Numero == t.Cartao).Saldo -= t.Valor;
                    t.Estado = "ENCERRADA";
                    return Retorno(operacao, "EncerrarTransacaoResponse", Campo("nsuAutorizacao", t.Nsu));
                }
                case "executarCancelarTransacao":
                {
                    string nsu = Txt(corpo, req, "nsuAutorizacao");
                    Transacao t = Transacoes.Values.FirstOrDefault(x => x.Nsu == nsu && x.Estado != "CANCELADA");
                    if (t != null)
                    {
                        if (t.Estado == "ENCERRADA") Cartoes.First(c => c.Numero == t.Cartao).Saldo += t.Valor;
                        t.Estado = "CANCELADA";
                    }
                    return Retorno(operacao, "CancelarTransacaoResponse", Campo("sucesso", t != null));
                }
                default:
                    throw new Exception("Operação " + operacao + " não atendida");
            }
        }
    }
}
