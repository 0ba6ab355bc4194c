// Stand-in for the WSConvenio benefit-card service (PBM "B") that 069 clsWSConvenio calls through
// the wsconvenio SOAP proxy, for this project's tests and runs. It is no authoriser: it holds a
// small register of its own (two companies, three cards, three product groups) and the
// transactions opened against it, in memory, for as long as it runs. It listens on 127.0.0.1; the
// settings "URL" and "Publicacao WS" of the section "WSConvenio" (as 069 FormConfigPBM saves them)
// point the program at http://127.0.0.1:<port>/ and wsconvenio.asmx.
//   dotnet WSConvenio.dll [port] [access code:password]      (default 8794 LOJA01:segredo)
// Each operation takes the M_* document in the body's xml element and answers the M_*_RET document
// in <Operation>Result; STATUS "0" is success, any other status carries MSG. Requests whose
// CREDENCIADO is not the one it was started with are refused. A transaction is opened for a known,
// unblocked card; its products are validated against their group (no group: blocked, status 2; a
// group without discount or a product whose discount is locked: status 1; a store discount above
// the group's: kept, status 3; otherwise the group's discount, status 0) and the card's balance;
// it is closed with products it validated (a blocked one is not charged), a form of payment of the card's company, the card's
// password when the card asks for one and an amount within what was validated and the balance;
// only a closed transaction is confirmed (the balance is debited then) and only one not yet
// cancelled is cancelled (a confirmed one gives the amount back). Pending are those opened or
// closed and neither confirmed nor cancelled; payments are the confirmed transactions of each day.
// An operation it does not serve gets a SOAP fault.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace WSConvenioStandIn
{
    class Empresa { public string Id, Nome, Fantasia, Cnpj; public (string Codigo, string Descricao, int Parcelas)[] Formas; }
    class Cartao { public string Numero, Nome, Cpf, EmpresaId, Senha; public bool Liberado; public decimal Limite, Saldo; }
    class Grupo { public string Id, Descricao; public decimal Desconto; }
    class Item { public string Codigo, Status; public decimal Qtde, Unitario, Liquido; }
    class Transacao
    {
        public string Id, Cartao, Operador, Estado = "ABERTA", FormaPagto, DocFiscal;
        public DateTime Abertura, Confirmacao;
        public decimal Valor;
        public List<Item> Itens = new List<Item>();
    }

    class Recusa : Exception { public readonly string Status; public Recusa(string status, string msg) : base(msg) { Status = status; } }

    static class Program
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static string Codigo = "LOJA01", Senha = "segredo";
        static int Proximo = 100001;
        static readonly Dictionary<string, Transacao> Transacoes = new Dictionary<string, Transacao>();

        static readonly Empresa[] Empresas =
        {
            new Empresa { Id = "10", Nome = "METALURGICA ALFA LTDA", Fantasia = "ALFA", Cnpj = "11222333000181", Formas = new[] { ("1", "DESCONTO EM FOLHA", 1) } },
            new Empresa { Id = "20", Nome = "COOPERATIVA BETA", Fantasia = "BETA", Cnpj = "44555666000199", Formas = new[] { ("1", "DESCONTO EM FOLHA", 1), ("2", "PARCELADO 2X", 2) } },
        };
        static readonly Cartao[] Cartoes =
        {
            new Cartao { Numero = "6037000000000011", Nome = "MARIA DA SILVA", Cpf = "12345678909", EmpresaId = "10", Liberado = true, Limite = 500m, Saldo = 500m },
            new Cartao { Numero = "6037000000000029", Nome = "JOSE PEREIRA", Cpf = "98765432100", EmpresaId = "20", Liberado = true, Senha = "1234", Limite = 300m, Saldo = 300m },
            new Cartao { Numero = "6037000000000037", Nome = "ANA SOUZA", Cpf = "11144477735", EmpresaId = "10", Liberado = false, Limite = 200m, Saldo = 200m },
        };
        static readonly Grupo[] Grupos =
        {
            new Grupo { Id = "1", Descricao = "GENERICOS", Desconto = 20m },
            new Grupo { Id = "2", Descricao = "REFERENCIA", Desconto = 10m },
            new Grupo { Id = "3", Descricao = "PERFUMARIA", Desconto = 0m },
        };

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8794;
            if (args.Length > 1 && args[1].Contains(":")) { Codigo = args[1].Split(':')[0]; Senha = args[1].Substring(Codigo.Length + 1); }
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("WSConvenio stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                int codigo = 200;
                string corpo;
                try
                {
                    string texto;
                    using (var leitor = new StreamReader(ctx.Request.InputStream, Encoding.UTF8)) texto = leitor.ReadToEnd();
                    XElement operacao = XDocument.Parse(texto).Descendants().First(e => e.Name.LocalName == "Body").Elements().First();
                    string nome = operacao.Name.LocalName;
                    string xml = operacao.Elements().FirstOrDefault(e => e.Name.LocalName == "xml")?.Value ?? "";
                    string resultado;
                    lock (Transacoes) resultado = Atender(nome, XElement.Parse(xml));
                    XNamespace ns = "wsconvenio";
                    corpo = Envelope(new XElement(ns + (nome + "Response"), new XElement(ns + (nome + "Result"), resultado)));
                }
                catch (Exception ex)
                {
                    codigo = 500;
                    XNamespace s = "http://schemas.xmlsoap.org/soap/envelope/";
                    corpo = Envelope(new XElement(s + "Fault", new XElement("faultcode", "soap:Server"), new XElement("faultstring", ex.Message)));
                }
                byte[] dados = Encoding.UTF8.GetBytes(corpo);
                ctx.Response.StatusCode = codigo;
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = dados.Length;
                ctx.Response.OutputStream.Write(dados, 0, dados.Length);
                ctx.Response.Close();
            }
        }

        static string Envelope(XElement conteudo)
        {
            XNamespace s = "http://schemas.xmlsoap.org/soap/envelope/";
            return new XElement(s + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", s.NamespaceName), new XElement(s + "Body", conteudo)).ToString(SaveOptions.DisableFormatting);
        }

        // The M_*_RET document of the operation: its root is the request's root with _PARAM
        // replaced by _RET, and a refusal carries only STATUS and MSG.
        static string Atender(string operacao, XElement req)
        {
            string raiz = req.Name.LocalName.Replace("_PARAM", "_RET");
            try
            {
                var cred = req.Element("CREDENCIADO");
                if ((string)cred?.Element("CODACESSO") != Codigo || (string)cred?.Element("SENHA") != Senha)
                    throw new Recusa("9", "Credenciado Não Autorizado");
                var ret = new XElement(raiz, new XElement("STATUS", "0"), new XElement("MSG", ""));
                ret.Add(Executar(operacao, req).ToArray());
                return ret.ToString(SaveOptions.DisableFormatting);
            }
            catch (Recusa r)
            {
                return new XElement(raiz, new XElement("STATUS", r.Status), new XElement("MSG", r.Message)).ToString(SaveOptions.DisableFormatting);
            }
        }

        static IEnumerable<XElement> Executar(string operacao, XElement req)
        {
            switch (operacao)
            {
                case "MListarEmpresas":
                    return new[] { new XElement("EMPRESAS", Empresas.Select(e => new XElement("EMPRESA", El("EMPRES_ID", e.Id), El("NOME", e.Nome), El("FANTASIA", e.Fantasia), El("CNPJ", e.Cnpj)))) };
                case "MConsultarCartoes": return ConsultarCartoes(req);
                case "MObterGruposProd":
                    return new[] { new XElement("GRUPOS", Grupos.Select(g => new XElement("GRUPO", El("GRUPO_PROD_ID", g.Id), El("DESCRICAO", g.Descricao)))) };
                case "MValidarFormasPagto": return FormasPagto(req);
                case "MAbrirTransacao": return Abrir(req);
                case "MValidarProdutos": return Validar(req);
                case "MFecharTransacao": return Fechar(req);
                case "MConfirmarTransacao": return Confirmar(req);
                case "MCancelarTransacao": return Cancelar(req);
                case "MCancelarProdTrans": return CancelarProdutos(req);
                case "MObterTransacoesPendentes":
                    return new[] { new XElement("TRANSACOES", Transacoes.Values.Where(t => t.Estado != "CONFIRMADA" && t.Estado != "CANCELADA").Select(t =>
                    {
                        var c = CartaoDe(t.Cartao);
                        return new XElement("TRANSACAO", El("TRANSID", t.Id), El("DATAHORA", t.Abertura.ToString("yyyy-MM-dd HH:mm:ss")), El("CARTAO", c.Numero), El("CPF", c.Cpf), El("NOMECONVENIADO", c.Nome), El("OPERADOR", t.Operador));
                    })) };
                case "MConsultarTransacao": return Consultar(req);
                case "MObterPagamentos": return Pagamentos();
                case "MObterAutorizacoesPagto": return AutorizacoesPagto(req);
                default: throw new InvalidOperationException("Operação não atendida: " + operacao);
            }
        }

        static IEnumerable<XElement> ConsultarCartoes(XElement req)
        {
            string busca = ((string)req.Element("NOME_CARTAO") ?? "").Trim();
            string empresa = ((string)req.Element("EMPRES_ID") ?? "").Trim();
            var achados = Cartoes.Where(c => busca != "" && (c.Nome.IndexOf(busca, StringComparison.OrdinalIgnoreCase) >= 0 || c.Numero == busca || c.Cpf == busca)
                                             && (empresa == "" || empresa == "0" || c.EmpresaId == empresa)).ToList();
            if (achados.Count == 0) throw new Recusa("3", "Nenhum Cartão Encontrado Para [" + busca + "]");
            return new[] { new XElement("CARTOES", achados.Select(c =>
            {
                var e = Empresas.First(x => x.Id == c.EmpresaId);
                return new XElement("CARTAO", El("CARTAO_ID", c.Numero.Substring(c.Numero.Length - 6)), El("CARTAO_LIB", c.Liberado ? "S" : "N"), El("CARTAO_NOME", c.Nome),
                    El("TITULAR_NOME", c.Nome), El("TITULAR_CPF", c.Cpf), El("TITULAR_LIB", "S"), El("TITULAR_LIMITEMES", Txt(c.Limite)), El("CARTAO_LIMITEMES", Txt(c.Limite)),
                    El("EMPRESA_ID", e.Id), El("EMPRESA_LIB", "S"), El("EMPRESA_NOME", e.Nome), El("CARTAO_NUMERO", c.Numero),
                    El("SALDO_DEVEDOR", Txt(c.Limite - c.Saldo)), El("SALDO_RESTANTE", Txt(c.Saldo)), El("STATUS_CARTAO", c.Liberado ? "0" : "1"), El("FIDELIDADE", "N"), El("SALDO_PONTOS", "0"));
            })) };
        }

        static IEnumerable<XElement> FormasPagto(XElement req)
        {
            var e = Empresas.FirstOrDefault(x => x.Id == ((string)req.Element("EMPRES_ID") ?? "").Trim()) ?? throw new Recusa("18", "Empresa Não Encontrada");
            DateTime inicio = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 10).AddMonths(1);
            return e.Formas.Select(f => new XElement("FORMAPAGTO", El("CODIGO", f.Codigo), El("DESCRICAO", f.Descricao),
                new XElement("PARCELAS", Enumerable.Range(0, f.Parcelas).Select(p => new XElement("PARCELA",
                    El("VENCIMENTO", inicio.AddMonths(p).ToString("yyyy-MM-dd")), El("PERCENTUAL", (10000 / f.Parcelas).ToString(Inv)))))));
        }

        static IEnumerable<XElement> Abrir(XElement req)
        {
            string numero = ((string)req.Element("CARTAO") ?? "").Trim(), cpf = ((string)req.Element("CPF") ?? "").Trim();
            var c = Cartoes.FirstOrDefault(x => (numero != "" && x.Numero == numero) || (numero == "" && cpf != "" && x.Cpf == cpf)) ?? throw new Recusa("2", "Cartão Não Encontrado");
            if (!c.Liberado) throw new Recusa("4", "Cartão Bloqueado Para Venda");
            var t = new Transacao { Id = (Proximo++).ToString(Inv), Cartao = c.Numero, Operador = (string)req.Element("OPERADOR") ?? "", Abertura = DateTime.Now };
            Transacoes[t.Id] = t;
            return new[] { El("TRANSID", t.Id), El("NOMECREDENCIADO", "CREDENCIADO " + Codigo), El("NOMECONVENIADO", c.Nome), El("PROG_DESC", ""), El("FIDELIDADE", "N"),
                El("SALDO_PONTOS", "0"), El("EMPRES_ID", c.EmpresaId), El("PEDE_SENHA", c.Senha != null ? "S" : "N") };
        }

        static IEnumerable<XElement> Validar(XElement req)
        {
            var t = Aberta(req);
            var produtos = req.Element("PRODUTOS")?.Elements("PRODUTO").ToList() ?? new List<XElement>();
            if (produtos.Count == 0) throw new Recusa("8", "Nenhum Produto Informado");
            var itens = new List<Item>();
            var saida = new List<XElement>();
            foreach (var p in produtos)
            {
                decimal qtde = Num(p, "QTDE"), bruto = Num(p, "PRCUNITBRU"), liquido = Num(p, "PRCUNITLIQ");
                if (qtde <= 0 || bruto <= 0) throw new Recusa("8", "Produto " + (string)p.Element("CODBARRAS") + " Sem Quantidade ou Preço");
                var g = Grupos.FirstOrDefault(x => x.Id == ((string)p.Element("GRUPO") ?? "").Trim());
                decimal descLoja = liquido > 0 && liquido < bruto ? bruto - liquido : 0, descUnit;
                string status, msg;
                if (g == null) { status = "2"; descUnit = 0; msg = "Produto Fora dos Grupos do Convênio"; }
                else if (g.Desconto == 0 || (string)p.Element("BLOQ_DESC") == "S") { status = "1"; descUnit = 0; msg = "Sem Desconto no Grupo " + g.Descricao; }
                else if (descLoja > Math.Round(bruto * g.Desconto / 100, 2)) { status = "3"; descUnit = descLoja; msg = "Desconto da Loja Mantido"; }
                else { status = "0"; descUnit = Math.Round(bruto * g.Desconto / 100, 2); msg = "Desconto " + Txt(g.Desconto) + "% " + g.Descricao; }
                decimal vlrBru = bruto * qtde, vlrDesc = descUnit * qtde;
                itens.Add(new Item { Codigo = (string)p.Element("CODBARRAS"), Status = status, Qtde = qtde, Unitario = bruto - descUnit, Liquido = vlrBru - vlrDesc });
                saida.Add(new XElement("PRODUTO", El("CODBARRAS", (string)p.Element("CODBARRAS")), El("STATUSPROD", status), El("QTDE", Txt(qtde)), El("PRCUNIT", Txt(bruto)),
                    El("VLRBRU", Txt(vlrBru)), El("PERCDESC", Txt(Math.Round(descUnit * 100 / bruto, 2))), El("VLRDESC", Txt(vlrDesc)), El("VLRLIQ", Txt(vlrBru - vlrDesc)),
                    El("NOMEPROGRAMA", g?.Descricao ?? ""), El("OBRIGRECEITA", "false"), El("PONTOSPROD", "0"), El("MENSAGEM", msg)));
            }
            decimal total = itens.Where(i => i.Status != "2").Sum(i => i.Liquido);
            if (total > CartaoDe(t.Cartao).Saldo) throw new Recusa("10", "Saldo Insuficiente: Disponível " + Txt(CartaoDe(t.Cartao).Saldo));
            t.Itens = itens;
            t.Estado = "VALIDADA";
            return new[] { El("TRANSID", t.Id), new XElement("PRODUTOS", saida), El("PONTOSTRANS", "0") };
        }

        static IEnumerable<XElement> Fechar(XElement req)
        {
            var t = Aberta(req);
            if (t.Estado != "VALIDADA") throw new Recusa("6", "Transação [" + t.Id + "] Sem Produtos Validados");
            var c = CartaoDe(t.Cartao);
            var validos = t.Itens.Where(i => i.Status != "2").ToList();
            foreach (var p in req.Element("PRODUTOS")?.Elements("PRODUTO") ?? Enumerable.Empty<XElement>())
                if (!t.Itens.Any(i => i.Codigo == (string)p.Element("CODBARRAS")))
                    throw new Recusa("11", "Produto " + (string)p.Element("CODBARRAS") + " Não Validado na Transação");
            var e = Empresas.First(x => x.Id == c.EmpresaId);
            var forma = e.Formas.FirstOrDefault(f => f.Codigo == ((string)req.Element("FORMAPAGTO") ?? "").Trim());
            if (forma.Codigo == null) throw new Recusa("12", "Forma de Pagamento Inválida Para a Empresa " + e.Fantasia);
            if (c.Senha != null && (string)req.Element("SENHA_CARTAO") != c.Senha) throw new Recusa("13", "Senha do Cartão Inválida");
            decimal valor = Num(req, "VALORAUT");
            if (valor <= 0 || valor > validos.Sum(i => i.Liquido)) throw new Recusa("14", "Valor Autorizado Inválido: " + Txt(valor));
            if (valor > c.Saldo) throw new Recusa("10", "Saldo Insuficiente: Disponível " + Txt(c.Saldo));
            t.Valor = valor;
            t.FormaPagto = forma.Codigo;
            t.Estado = "FECHADA";
            var linhas = new[] { "COMPROVANTE CONVENIO", "TRANSACAO: " + t.Id, "CARTAO: " + c.Numero, "CONVENIADO: " + c.Nome, "EMPRESA: " + e.Fantasia,
                "FORMA: " + forma.Descricao, "VALOR: " + Txt(valor) };
            return new[] { El("TRANSID", t.Id), new XElement("CUPOMAUT", linhas.Select(l => El("LINHA", l)), El("LINHA", "ASSINATURA: ____________________")),
                new XElement("CUPOMPD", linhas.Select(l => El("LINHA", l))) };
        }

        static IEnumerable<XElement> Confirmar(XElement req)
        {
            var t = Existente(req);
            if (t.Estado != "FECHADA") throw new Recusa("15", "Transação [" + t.Id + "] " + (t.Estado == "CONFIRMADA" ? "Já Confirmada" : t.Estado == "CANCELADA" ? "Cancelada" : "Não Fechada"));
            var numero = ((string)req.Element("CARTAO") ?? "").Trim();
            if (numero != "" && numero != t.Cartao) throw new Recusa("7", "Cartão Não Pertence à Transação [" + t.Id + "]");
            CartaoDe(t.Cartao).Saldo -= t.Valor;
            t.DocFiscal = (string)req.Element("DOCFISCAL");
            t.Confirmacao = DateTime.Now;
            t.Estado = "CONFIRMADA";
            return new[] { El("TRANSID", t.Id) };
        }

        static IEnumerable<XElement> Cancelar(XElement req)
        {
            var t = Existente(req);
            if (t.Estado == "CANCELADA") throw new Recusa("16", "Transação [" + t.Id + "] Já Cancelada");
            if (t.Estado == "CONFIRMADA") CartaoDe(t.Cartao).Saldo += t.Valor;
            t.Estado = "CANCELADA";
            return Enumerable.Empty<XElement>();
        }

        static IEnumerable<XElement> CancelarProdutos(XElement req)
        {
            var t = Existente(req);
            if (t.Estado != "CONFIRMADA" && t.Estado != "FECHADA") throw new Recusa("15", "Transação [" + t.Id + "] Não Fechada");
            decimal total = 0;
            foreach (var p in req.Element("PRODUTOS")?.Elements("PRODUTO") ?? Enumerable.Empty<XElement>())
            {
                var i = t.Itens.FirstOrDefault(x => x.Codigo == (string)p.Element("CODBARRAS") && x.Status != "2") ?? throw new Recusa("11", "Produto " + (string)p.Element("CODBARRAS") + " Não Pertence à Transação");
                decimal qtde = Num(p, "QTDECANC");
                if (qtde <= 0 || qtde > i.Qtde) throw new Recusa("19", "Quantidade Inválida Para o Produto " + i.Codigo);
                i.Qtde -= qtde;
                total += i.Unitario * qtde;
            }
            if (total == 0) throw new Recusa("8", "Nenhum Produto Informado");
            total = Math.Min(total, t.Valor);
            t.Valor -= total;
            if (t.Estado == "CONFIRMADA") CartaoDe(t.Cartao).Saldo += total;
            return Enumerable.Empty<XElement>();
        }

        static IEnumerable<XElement> Consultar(XElement req)
        {
            var t = Existente(req);
            var c = CartaoDe(t.Cartao);
            var e = Empresas.First(x => x.Id == c.EmpresaId);
            int parcelas = t.FormaPagto == null ? 1 : e.Formas.First(f => f.Codigo == t.FormaPagto).Parcelas;
            long centavos = (long)(t.Valor * 100);
            DateTime inicio = new DateTime(t.Abertura.Year, t.Abertura.Month, 10).AddMonths(1);
            return new[] { new XElement("AUTORIZACOES", Enumerable.Range(0, parcelas).Select(p => new XElement("AUTORIZACAO", El("AUTORIZACAO_NUM", t.Id),
                El("VALOR", (centavos / parcelas + (p == 0 ? centavos % parcelas : 0)).ToString(Inv)), El("DATAPARCELA", inicio.AddMonths(p).ToString("yyyy-MM-dd")),
                El("HISTORICO", t.Estado), El("CARTAO", c.Numero), El("CODIMPORTACAO", ""), El("NOMECARTAO", c.Nome), El("NOMETITULAR", c.Nome),
                El("CODACESSO", Codigo), El("DATAVENCEMPR", inicio.AddMonths(p).ToString("yyyy-MM-dd"))))) };
        }

        static IEnumerable<XElement> Pagamentos()
        {
            return new[] { new XElement("PAGAMENTOS", Transacoes.Values.Where(t => t.Estado == "CONFIRMADA").GroupBy(t => t.Confirmacao.Date).OrderBy(g => g.Key).Select(g =>
            {
                string valor = ((long)(g.Sum(t => t.Valor) * 100)).ToString(Inv);
                return new XElement("PAGAMENTO", El("CRED_ID", Codigo), El("PAGAMENTO_CRED_ID", g.Key.ToString("yyyyMMdd")), El("DATA_PGTO", g.Key.ToString("yyyy-MM-dd")),
                    El("VALOR_TOTAL", valor), El("PER_COMISSAO", "0"), El("VALOR_COMISSAO", "0"), El("VALOR_PAGO", valor), El("TAXAS_FIXAS", "0"), El("TAXAS_VARIAVEIS", "0"), El("SO_CONFIRMADAS", "S"));
            })) };
        }

        static IEnumerable<XElement> AutorizacoesPagto(XElement req)
        {
            string id = ((string)req.Element("PAGAMENTO_CRED_ID") ?? "").Trim();
            var dia = Transacoes.Values.Where(t => t.Estado == "CONFIRMADA" && t.Confirmacao.ToString("yyyyMMdd") == id).ToList();
            if (dia.Count == 0) throw new Recusa("17", "Pagamento [" + id + "] Não Encontrado");
            return new[] { new XElement("AUTORIZACOES", dia.Select(t => new XElement("AUTORIZACAO", El("AUTOR_NUM", t.Id), El("VALOR", ((long)(t.Valor * 100)).ToString(Inv))))) };
        }

        static Transacao Existente(XElement req)
        {
            string id = ((string)req.Element("TRANSID") ?? "").Trim();
            return Transacoes.TryGetValue(id, out var t) ? t : throw new Recusa("5", "Transação [" + id + "] Não Encontrada");
        }

        // A transaction still open (opened or validated), for the card named in the request if any.
        static Transacao Aberta(XElement req)
        {
            var t = Existente(req);
            if (t.Estado != "ABERTA" && t.Estado != "VALIDADA") throw new Recusa("6", "Transação [" + t.Id + "] Não Está Aberta (" + t.Estado + ")");
            string numero = ((string)req.Element("CARTAO") ?? "").Trim();
            if (numero != "" && numero != t.Cartao) throw new Recusa("7", "Cartão Não Pertence à Transação [" + t.Id + "]");
            return t;
        }

        static Cartao CartaoDe(string numero) => Cartoes.First(c => c.Numero == numero);
        static XElement El(string nome, string valor) => new XElement(nome, valor ?? "");
        static string Txt(decimal valor) => valor.ToString("0.00", Inv);
        static decimal Num(XElement e, string nome) =>
            decimal.TryParse(((string)e.Element(nome) ?? "").Replace(",", "."), NumberStyles.Number, Inv, out var v) ? v : 0;
    }
}
