// Stand-in for the Farmacia Popular authoriser (the Ministry of Health's SOAP service) that 069
// FPopular calls through wsFPopular.ServicoSolicitacaoWSClient, for this project's tests and runs.
// It is no Ministry: it keeps its authorisations in memory only. It listens on 127.0.0.1 over TLS,
// as the client's binding asks (Transport security), with a self-signed certificate for 127.0.0.1
// and localhost that it makes at each start and writes, public part only, to <folder>/farmaciapopular.pem;
// the run trusts it (Mono's user store) and the setting Farmacia Popular / URL points the program
// at https://127.0.0.1:<port>/.
//   dotnet FarmaciaPopular.dll [port] [folder] [pharmacy login:password]    (default 8793, current folder)
// It answers the four operations the program calls, in the shape the client writes and reads (the
// operation element in the service's namespace holding in0, the request, and in1, the logins):
//   executarSolicitacao   phase 1: checks the logins, CNPJ and CPF (check digits), CRM, UF, date,
//                         the pharmacy's request code and the station DNA (the hash the station
//                         library stand-in makes of the request); each medicine is authorised (00SM,
//                         the requested quantity and price echoed, the Ministry paying the price)
//                         or refused with its code; an authorisation number is issued when any is.
//   confirmarAutorizacao  phase 2: the number and request code must match, the coupon is kept; once.
//   confirmarRecebimento  phase 3: after phase 2, same coupon, each item as authorised; once.
//   executarEstorno       reverses returned quantities of a confirmed authorisation, never more
//                         than was authorised, so a quantity is reversed only once.
// Codes and texts follow the service's list (00S, 17S, 42A, 23R, 02EM...).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace FarmaciaPopularStandIn
{
    class Item
    {
        public string Ean, Codigo;
        public double QtPrescrita, QtSolicitada, QtAutorizada, QtEstornada, Preco, SubsMS, SubsPaciente;
    }

    class Autorizacao
    {
        public string Numero, Cnpj, CoSolicitacao, Cupom;
        public int Fase = 1;
        public List<Item> Itens = new List<Item>();
    }

    static class Program
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly Dictionary<string, Autorizacao> Autorizacoes = new Dictionary<string, Autorizacao>();
        static readonly string[] Ufs = "AC AL AP AM BA CE DF ES GO MA MT MS MG PA PB PR PE PI RJ RN RS RO RR SC SP SE TO".Split(' ');
        static string Login = "";
        static long Sequencia;

        static void Main(string[] args)
        {
            int porta = args.Length > 0 ? int.Parse(args[0]) : 8793;
            string pasta = args.Length > 1 ? args[1] : Directory.GetCurrentDirectory();
            Login = args.Length > 2 ? args[2] : "";
            Sequencia = long.Parse(DateTime.Now.ToString("yyMMdd", Inv)) * 1000000;
            X509Certificate2 cert = Certificado(Path.Combine(pasta, "farmaciapopular.pem"));
            var listener = new TcpListener(IPAddress.Loopback, porta);
            listener.Start();
            Console.WriteLine("Farmacia Popular stand-in listening on https://127.0.0.1:" + porta + "/ certificate " + Path.Combine(pasta, "farmaciapopular.pem"));
            while (true)
            {
                TcpClient cliente = listener.AcceptTcpClient();
                Task.Run(() => Atender(cliente, cert));
            }
        }

        // A new key and self-signed certificate for 127.0.0.1 and localhost (also as a DNS name, which
        // Mono's name check reads for an address); its public part in PEM goes to sArquivo. Its subject
        // is its own: Mono's user store files a root under the hash of its subject, so two stand-ins
        // running at once with one subject would take each other's place there.
        static X509Certificate2 Certificado(string sArquivo)
        {
            using (RSA rsa = RSA.Create(2048))
            {
                var req = new CertificateRequest("CN=127.0.0.1, OU=" + Guid.NewGuid().ToString("N"), rsa, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                var nomes = new SubjectAlternativeNameBuilder();
                nomes.AddIpAddress(IPAddress.Loopback);
                nomes.AddDnsName("127.0.0.1");
                nomes.AddDnsName("localhost");
                req.CertificateExtensions.Add(nomes.Build());
                req.CertificateExtensions.Add(new X509BasicConstraintsExtension(true, false, 0, true));
                using (X509Certificate2 c = req.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1)))
                {
                    File.WriteAllText(sArquivo, c.ExportCertificatePem() + "\n");
                    return X509CertificateLoader.LoadPkcs12(c.Export(X509ContentType.Pfx), null);
                }
            }
        }

        static void Atender(TcpClient cliente, X509Certificate2 cert)
        {
            try
            {
                using (cliente)
                using (var ssl = new SslStream(cliente.GetStream()))
                {
                    ssl.AuthenticateAsServer(cert);
                    var cab = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                    string linha = Linha(ssl);
                    for (string l = Linha(ssl); !string.IsNullOrEmpty(l); l = Linha(ssl))
                    {
                        int i = l.IndexOf(':');
                        if (i > 0) cab[l.Substring(0, i).Trim()] = l.Substring(i + 1).Trim();
                    }
                    if (cab.TryGetValue("Expect", out string exp) && exp.StartsWith("100", StringComparison.Ordinal))
                        Escrever(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue\r\n\r\n"));
                    int tam = cab.TryGetValue("Content-Length", out string t) ? int.Parse(t) : 0;
                    byte[] corpo = new byte[tam];
                    for (int lidos = 0, n; lidos < tam; lidos += n)
                        if ((n = ssl.Read(corpo, lidos, tam - lidos)) == 0) return;
                    int status = 200;
                    string resposta;
                    try { resposta = linha != null && linha.StartsWith("POST ", StringComparison.Ordinal) ? Soap(Encoding.UTF8.GetString(corpo)) : throw new InvalidOperationException("Use POST."); }
                    catch (Exception ex) { status = 500; resposta = Falha(ex.Message); }
                    byte[] dados = Encoding.UTF8.GetBytes(resposta);
                    Escrever(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 " + status + (status == 200 ? " OK" : " Internal Server Error") +
                        "\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: " + dados.Length + "\r\nConnection: close\r\n\r\n"));
                    Escrever(ssl, dados);
                }
            }
            catch (Exception ex) { Console.Error.WriteLine(ex.Message); }
        }

        static string Linha(Stream s)
        {
            var sb = new StringBuilder();
            for (int b = s.ReadByte(); b >= 0; b = s.ReadByte())
            {
                if (b == '\n') return sb.ToString().TrimEnd('\r');
                sb.Append((char)b);
            }
            return sb.Length > 0 ? sb.ToString() : null;
        }

        static void Escrever(Stream s, byte[] dados) { s.Write(dados, 0, dados.Length); s.Flush(); }

        const string Env = "http://schemas.xmlsoap.org/soap/envelope/";

        static string Falha(string sMsg) =>
            new XElement(XName.Get("Envelope", Env), new XAttribute(XNamespace.Xmlns + "s", Env),
                new XElement(XName.Get("Body", Env), new XElement(XName.Get("Fault", Env),
                    new XElement("faultcode", "s:Server"), new XElement("faultstring", sMsg)))).ToString(SaveOptions.DisableFormatting);

        static string Soap(string sXml)
        {
            XElement op = XDocument.Parse(sXml).Root.Elements().First(e => e.Name.LocalName == "Body").Elements().First();
            XNamespace ns = op.Name.Namespace;
            XElement in0 = Filho(op, "in0"), in1 = Filho(op, "in1");
            if (in0 == null || in1 == null) throw new InvalidOperationException(op.Name.LocalName + ": in0/in1 não informados.");
            Dictionary<string, object> ret;
            lock (Autorizacoes)
            {
                switch (op.Name.LocalName)
                {
                    case "executarSolicitacao": ret = Solicitar(in0, in1); break;
                    case "confirmarAutorizacao": ret = Confirmar(in0, in1); break;
                    case "confirmarRecebimento": ret = Receber(in0, in1); break;
                    case "executarEstorno": ret = Estornar(in0, in1); break;
                    default: throw new InvalidOperationException("Operação " + op.Name.LocalName + " não existe.");
                }
            }
            return new XElement(XName.Get("Envelope", Env), new XAttribute(XNamespace.Xmlns + "s", Env),
                new XElement(XName.Get("Body", Env),
                    new XElement(ns + (op.Name.LocalName + "Response"),
                        new XElement(ns + (op.Name.LocalName + "Return"), Elementos(ns, ret))))).ToString(SaveOptions.DisableFormatting);
        }

        static IEnumerable<XElement> Elementos(XNamespace ns, Dictionary<string, object> campos)
        {
            foreach (var c in campos)
            {
                if (c.Value is IEnumerable<Dictionary<string, object>> itens)
                    yield return new XElement(ns + c.Key, itens.Select(i => new XElement(ns + "MedicamentoDTO", Elementos(ns, i))));
                else if (c.Value != null)
                    yield return new XElement(ns + c.Key, c.Value is double d ? d.ToString("R", Inv) : c.Value.ToString());
            }
        }

        static XElement Filho(XElement e, string nome) => e?.Elements().FirstOrDefault(x => x.Name.LocalName == nome);
        static string Texto(XElement e, string nome) => (Filho(e, nome)?.Value ?? "").Trim();
        static double Numero(XElement e, string nome) =>
            double.TryParse(Texto(e, nome), NumberStyles.Float, Inv, out double d) ? d : 0;
        static IEnumerable<XElement> Medicamentos(XElement e) => Filho(e, "arrMedicamentoDTO")?.Elements() ?? Enumerable.Empty<XElement>();

        // The pharmacy's login: 10 (none), 11 (no password), 12 (not the one the stand-in was started with).
        static string Usuario(XElement in1, string sInvalido)
        {
            string u = Texto(in1, "usuarioFarmacia"), s = Texto(in1, "senhaFarmacia");
            if (u == "") return "10";
            if (s == "") return "11";
            if (Login != "" && u + ":" + s != Login) return sInvalido;
            return null;
        }

        static Dictionary<string, object> Recusa(string sCodigo, string sMsg, string sCampoCodigo, string sCampoMsg) =>
            new Dictionary<string, object> { [sCampoCodigo] = sCodigo, [sCampoMsg] = sMsg };

        static Dictionary<string, object> Solicitar(XElement s, XElement u)
        {
            Dictionary<string, object> R(string c, string m) => Recusa(c + "S", "SOLICITAÇÃO NÃO AUTORIZADA. " + m, "inAutorizacaoSolicitacao", "descMensagemErro");
            string cod = Usuario(u, "12");
            if (cod != null) return R(cod, "LOGIN OU SENHA DA FARMÁCIA INVÁLIDO.");
            string cnpj = Texto(s, "nuCnpj"), cpf = Texto(s, "nuCpf"), crm = Texto(s, "nuCrm"), uf = Texto(s, "sgUfCrm");
            string data = Texto(s, "dtEmissaoReceitaAsString"), coSol = Texto(s, "coSolicitacaoFarmacia"), dna = Texto(s, "dnaEstacao");
            if (cnpj == "") return R("14", "CNPJ DO ESTABELECIMENTO NÃO INFORMADO.");
            if (!Cnpj(cnpj)) return R("29", "CNPJ DO ESTABELECIMENTO INFORMADO É INVÁLIDO.");
            if (cpf == "") return R("16", "CPF DO PACIENTE NÃO INFORMADO.");
            if (!Cpf(cpf)) return R("17", "CPF DO PACIENTE É INVÁLIDO.");
            if (crm == "") return R("19", "CRM DO MÉDICO QUE EMITIU A RECEITA NÃO INFORMADO.");
            if (!crm.All(char.IsDigit)) return R("42", "CARACTERE INVÁLIDO NO CAMPO CRM.");
            if (uf == "") return R("20", "SIGLA UF CRM DO MÉDICO QUE EMITIU A RECEITA NÃO INFORMADA.");
            if (!Ufs.Contains(uf.ToUpperInvariant())) return R("21", "SIGLA UF CRM DO MÉDICO QUE EMITIU A RECEITA INVÁLIDA.");
            if (data == "") return R("22", "DATA DE EMISSÃO DA RECEITA NÃO INFORMADA.");
            if (!DateTime.TryParseExact(data, "dd/MM/yyyy", Inv, DateTimeStyles.None, out _)) return R("23", "DATA DE EMISSÃO INVÁLIDA.");
            if (coSol == "") return R("25", "CÓDIGO DE SOLICITAÇÃO DA FARMÁCIA NÃO INFORMADO.");
            if (coSol.Length > 15) return R("43", "LIMITE DE CARACTERES PARA O CAMPO CÓDIGO DE SOLICITAÇÃO ULTRAPASSADO.");
            if (!coSol.All(char.IsDigit)) return R("44", "CARACTERE INVÁLIDO NO CAMPO CÓDIGO DA SOLICITACAO.");
            var meds = Medicamentos(s).ToList();
            if (meds.Count == 0) return R("26", "LISTA DE MEDICAMENTO NÃO INFORMADA.");
            if (dna == "") return R("49", "DNA DA ESTAÇÃO NÃO INFORMADO.");
            int p = dna.LastIndexOf('.');
            if (p < 0 || dna.Substring(p + 1) != Dna(dna.Substring(0, p), cnpj, cpf, crm, uf, data)) return R("51", "DNA DA TRANSAÇÃO GERADO PELO GBAS É INVÁLIDO.");

            // Only the check digits of the CNPJ and CPF are tested, nothing ties the CNPJ to the
            // login, and the same patient can be authorised again at once; the Ministry's service
            // also checks that the pharmacy is accredited and that the patient is within their
            // dispensing limits.
            var aut = new Autorizacao { Cnpj = cnpj, CoSolicitacao = coSol };
            foreach (XElement m in meds)
            {
                var it = new Item { Ean = Texto(m, "coCodigoBarra"), QtPrescrita = Numero(m, "qtPrescrita"), QtSolicitada = Numero(m, "qtSolicitada"), Preco = Numero(m, "vlPrecoVenda") };
                // Any non-empty barcode passes here, whereas the Ministry's service authorises
                // only medicines on the programme's list.
                if (it.Ean == "") it.Codigo = "10SM";
                else if (it.QtPrescrita <= 0) it.Codigo = "12SM";
                else if (it.QtPrescrita != Math.Floor(it.QtPrescrita)) it.Codigo = "13SM";
                else if (it.QtSolicitada <= 0) it.Codigo = "15SM";
                else if (it.QtSolicitada != Math.Floor(it.QtSolicitada)) it.Codigo = "16SM";
                else if (it.Preco <= 0) it.Codigo = "18SM";
                else if (it.Preco < 1) it.Codigo = "30SM";
                else
                {
                    // No reference table here: the sale price stands as the reference, paid by the Ministry.
                    it.Codigo = "00SM";
                    it.QtAutorizada = it.QtSolicitada;
                    it.SubsMS = Math.Round(it.Preco, 2);
                }
                aut.Itens.Add(it);
            }
            int ok = aut.Itens.Count(i => i.Codigo == "00SM");
            var ret = new Dictionary<string, object>
            {
                ["arrMedicamentoDTO"] = Itens(aut.Itens),
                ["coSolicitacaoFarmacia"] = coSol,
                ["inAutorizacaoSolicitacao"] = ok == aut.Itens.Count ? "00S" : ok > 0 ? "01S" : "02S",
                ["descMensagemErro"] = ok == aut.Itens.Count ? "SOLICITAÇÃO PRÉ-AUTORIZADA." : ok > 0 ? "SOLICITAÇÃO PARCIALMENTE PRÉ-AUTORIZADA." : "SOLICITAÇÃO NÃO AUTORIZADA. NENHUM MEDICAMENTO AUTORIZADO.",
            };
            if (ok > 0)
            {
                aut.Numero = (++Sequencia).ToString(Inv);
                Autorizacoes[aut.Numero] = aut;
                ret["nuAutorizacao"] = aut.Numero;
            }
            return ret;
        }

        static Dictionary<string, object> Confirmar(XElement c, XElement u)
        {
            Dictionary<string, object> R(string cd, string m) => Recusa(cd + "A", "PRÉ-AUTORIZAÇÃO NÃO CONFIRMADA. " + m, "inAutorizacaoSolicitacao", "descMensagemErro");
            string cod = Usuario(u, "12");
            if (cod != null) return R(cod, "LOGIN OU SENHA DA FARMÁCIA INVÁLIDO.");
            string coSol = Texto(c, "coSolicitacaoFarmacia"), num = Texto(c, "nuAutorizacao"), cupom = Texto(c, "nuCupomFiscal");
            if (coSol == "") return R("14", "CÓDIGO DE SOLICITAÇÃO DA FARMÁCIA NÃO INFORMADO.");
            if (num == "") return R("16", "NÚMERO DA AUTORIZAÇÃO NÃO INFORMADO.");
            if (!Autorizacoes.TryGetValue(num, out Autorizacao aut)) return R("17", "NÚMERO DA AUTORIZAÇÃO INFORMADO INVÁLIDO OU INEXISTENTE.");
            if (aut.CoSolicitacao != coSol) return R("15", "CÓDIGO DA SOLICITAÇÃO DA FARMÁCIA É INVÁLIDO OU INEXISTENTE.");
            if (cupom == "") return R("18", "NÚMERO DO CUPOM FISCAL NÃO INFORMADO.");
            if (cupom.Length > 30) return R("30", "LIMITE DE CARACTERES PARA O CAMPO NÚMERO DO CUPOM FISCAL ULTRAPASSADO.");
            if (!cupom.All(char.IsDigit)) return R("44", "CARACTERE INVÁLIDO NO CAMPO CUPOM FISCAL.");
            if (aut.Fase == 2) return Recusa("42A", "PRÉ-AUTORIZAÇÃO JÁ FOI CONFIRMADA NA 2. FASE COM SUCESSO ANTERIORMENTE.", "inAutorizacaoSolicitacao", "descMensagemErro");
            if (aut.Fase == 3) return Recusa("43A", "PRÉ-AUTORIZAÇÃO JÁ FOI CONFIRMADA NA 3. FASE COM SUCESSO ANTERIORMENTE. VENDA JÁ EFETIVADA.", "inAutorizacaoSolicitacao", "descMensagemErro");
            aut.Fase = 2;
            aut.Cupom = cupom;
            return new Dictionary<string, object>
            {
                ["arrMedicamentoDTO"] = Itens(aut.Itens.Where(i => i.QtAutorizada > 0), "00AM"),
                ["coSolicitacaoFarmacia"] = coSol,
                ["inAutorizacaoSolicitacao"] = "00A",
                ["descMensagemErro"] = "PRÉ-AUTORIZAÇÃO CONFIRMADA COM SUCESSO. AGUARDANDO CONFIRMAÇÃO DO RECEBIMENTO NA 3. FASE PARA EFETIVAR A VENDA.",
                ["nuAutorizacao"] = num,
                ["nuCupomFiscal"] = cupom,
                ["statusConfirmacao"] = "CONFIRMADA",
            };
        }

        static Dictionary<string, object> Receber(XElement r, XElement u)
        {
            Dictionary<string, object> R(string cd, string m) => Recusa(cd + "R", "RECEBIMENTO NÃO CONFIRMADO. " + m, "codigoRetorno", "mensagemRetorno");
            string cod = Usuario(u, "15");
            if (cod != null) return R(cod, "LOGIN OU SENHA DA FARMÁCIA INVÁLIDO.");
            string num = Texto(r, "nuAutorizacao"), cupom = Texto(r, "nuCupomFiscal");
            var meds = Medicamentos(r).ToList();
            if (num == "") return R("12", "NÚMERO DA AUTORIZAÇÃO NÃO INFORMADO.");
            if (cupom == "") return R("13", "NÚMERO DO CUPOM FISCAL NÃO INFORMADO.");
            if (meds.Count == 0) return R("14", "LISTA DE MEDICAMENTOS NÃO INFORMADA.");
            if (!Autorizacoes.TryGetValue(num, out Autorizacao aut)) return R("16", "NÚMERO DE PRÉ-AUTORIZAÇÃO NÃO EXISTE.");
            if (aut.Fase == 1) return R("17", "PRÉ-AUTORIZAÇÃO NÃO CONFIRMADA JUNTO AO MINISTÉRIO DA SAÚDE.");
            if (aut.Fase == 3) return Recusa("23R", "RECEBIMENTO JÁ FOI CONFIRMADO COM SUCESSO ANTERIORMENTE.", "codigoRetorno", "mensagemRetorno");
            if (aut.Cupom != cupom) return R("18", "NÚMERO DO CUPOM FISCAL NÃO CONFERE COM O DA CONFIRMAÇÃO.");
            var itens = new List<Dictionary<string, object>>();
            int ok = 0;
            foreach (XElement m in meds)
            {
                string ean = Texto(m, "coCodigoBarra");
                Item it = aut.Itens.FirstOrDefault(i => i.Ean == ean && i.QtAutorizada > 0);
                string c = ean == "" ? "10RM" : it == null ? "22RM"
                    : Numero(m, "qtAutorizada") != it.QtAutorizada ? "15RM"
                    : Math.Abs(Numero(m, "vlPrecoSubsidiadoMS") - it.SubsMS) > 0.005 ? "16RM"
                    : Math.Abs(Numero(m, "vlPrecoSubsidiadoPaciente") - it.SubsPaciente) > 0.005 ? "17RM" : "00RM";
                if (c == "00RM") ok++;
                itens.Add(new Dictionary<string, object> { ["coCodigoBarra"] = ean, ["inAutorizacaoMedicamento"] = c, ["qtAutorizada"] = it?.QtAutorizada ?? 0,
                    ["vlPrecoVenda"] = it?.Preco ?? 0, ["vlPrecoSubsidiadoMS"] = it?.SubsMS ?? 0, ["vlPrecoSubsidiadoPaciente"] = it?.SubsPaciente ?? 0 });
            }
            var ret = new Dictionary<string, object> { ["arrMedicamentoDTO"] = itens, ["nuAutorizacao"] = num };
            if (ok == 0) { ret["codigoRetorno"] = "02R"; ret["mensagemRetorno"] = "RECEBIMENTO NÃO CONFIRMADO. NENHUM MEDICAMENTO CONFIRMADO."; return ret; }
            aut.Fase = 3;
            ret["codigoRetorno"] = ok == meds.Count ? "00R" : "01R";
            ret["mensagemRetorno"] = ok == meds.Count ? "RECEBIMENTO CONFIRMADO COM SUCESSO." : "RECEBIMENTO PARCIALMENTE CONFIRMADO.";
            ret["statusRecebimento"] = "RECEBIDO";
            // The linked receipt, one line per '@', as the program prints it under the coupon.
            ret["cupomVinculado"] = "FARMACIA POPULAR@AUTORIZACAO " + num + "@CUPOM " + cupom + "@CNPJ " + aut.Cnpj + "@" +
                string.Join("@", aut.Itens.Where(i => i.QtAutorizada > 0).Select(i => i.Ean + " QTD " + i.QtAutorizada.ToString(Inv) + " MS " + i.SubsMS.ToString("0.00", Inv)));
            return ret;
        }

        static Dictionary<string, object> Estornar(XElement e, XElement u)
        {
            Dictionary<string, object> R(string cd, string m) => Recusa(cd + "E", "ESTORNO NÃO AUTORIZADO. " + m, "inSituacaoEstorno", "descMensagemErro");
            string cod = Usuario(u, "12");
            if (cod != null) return R(cod, "LOGIN OU SENHA DA FARMÁCIA INVÁLIDO.");
            string cnpj = Texto(e, "nuCnpj"), num = Texto(e, "nuAutorizacao");
            var meds = Medicamentos(e).ToList();
            if (cnpj == "") return R("14", "CNPJ ESTABELECIMENTO NÃO INFORMADO.");
            if (!Cnpj(cnpj)) return R("19", "CNPJ DO ESTABELECIMENTO INFORMADO É INVÁLIDO.");
            if (num == "") return R("16", "NÚMERO DA AUTORIZAÇÃO NÃO INFORMADO.");
            if (!Autorizacoes.TryGetValue(num, out Autorizacao aut) || aut.Fase < 2) return R("29", "NÚMERO DA AUTORIZAÇÃO INVÁLIDO, INEXISTENTE OU NÃO CONFIRMADA.");
            if (aut.Cnpj != cnpj) return R("17", "NÚMERO DA AUTORIZAÇÃO NÃO PERTENCE AO ESTABELECIMENTO INFORMADO.");
            if (meds.Count == 0) return R("18", "LISTA DE MEDICAMENTO NÃO INFORMADA.");
            var itens = new List<Dictionary<string, object>>();
            int ok = 0;
            foreach (XElement m in meds)
            {
                string ean = Texto(m, "coCodigoBarra");
                double qt = Numero(m, "qtDevolvida");
                Item it = aut.Itens.FirstOrDefault(i => i.Ean == ean && i.QtAutorizada > 0);
                double resta = it == null ? 0 : it.QtAutorizada - it.QtEstornada;
                string c = ean == "" ? "10EM" : it == null ? "12EM" : qt <= 0 ? "13EM" : resta <= 0 ? "02EM" : qt > resta ? "14EM" : qt < resta ? "01EM" : "00EM";
                if (c == "00EM" || c == "01EM") { it.QtEstornada += qt; ok++; }
                itens.Add(new Dictionary<string, object> { ["coCodigoBarra"] = ean, ["inAutorizacaoEstorno"] = c, ["qtDevolvida"] = qt, ["qtEstornada"] = it?.QtEstornada ?? 0 });
            }
            var ret = new Dictionary<string, object> { ["arrMedicamentoDTO"] = itens };
            ret["inSituacaoEstorno"] = ok == 0 ? "02E" : ok == meds.Count ? "00E" : "01E";
            ret["descMensagemErro"] = ok == 0 ? "ESTORNO NÃO EFETUADO. NENHUM MEDICAMENTO ESTORNADO." : ok == meds.Count ? "ESTORNO AUTORIZADO." : "ESTORNO PARCIALMENTE AUTORIZADO.";
            if (ok > 0) ret["nuEstorno"] = (++Sequencia).ToString(Inv);
            return ret;
        }

        static IEnumerable<Dictionary<string, object>> Itens(IEnumerable<Item> itens, string sCodigo = null) =>
            itens.Select(i => new Dictionary<string, object>
            {
                ["coCodigoBarra"] = i.Ean, ["inAutorizacaoMedicamento"] = sCodigo ?? i.Codigo, ["qtAutorizada"] = i.QtAutorizada,
                ["qtPrescrita"] = i.QtPrescrita, ["qtSolicitada"] = i.QtSolicitada, ["vlPrecoVenda"] = i.Preco,
                ["vlPrecoSubsidiadoMS"] = i.SubsMS, ["vlPrecoSubsidiadoPaciente"] = i.SubsPaciente,
            }).ToList();

        // The station DNA as the station library stand-in (stubs/Gbasmsb) makes it: FNV-1a over station|cnpj|cpf|crm|uf|date.
        static string Dna(string sEstacao, params string[] partes)
        {
            uint h = 2166136261;
            foreach (byte b in Encoding.UTF8.GetBytes(sEstacao + "|" + string.Join("|", partes))) h = (h ^ b) * 16777619;
            return h.ToString("x8", Inv);
        }

        static bool Cpf(string s) => s.Length == 11 && s.All(char.IsDigit) && s.Distinct().Count() > 1 && Digito(s, 9, 10) && Digito(s, 10, 11);
        static bool Digito(string s, int n, int peso)
        {
            int soma = 0;
            for (int i = 0; i < n; i++) soma += (s[i] - '0') * (peso - i);
            int d = soma * 10 % 11 % 10;
            return d == s[n] - '0';
        }

        static bool Cnpj(string s)
        {
            if (s.Length != 14 || !s.All(char.IsDigit) || s.Distinct().Count() == 1) return false;
            int[] p = { 6, 5, 4, 3, 2, 9, 8, 7, 6, 5, 4, 3, 2 };
            for (int n = 12; n <= 13; n++)
            {
                int soma = 0;
                for (int i = 0; i < n; i++) soma += (s[i] - '0') * p[i + 13 - n];
                int d = soma % 11 < 2 ? 0 : 11 - soma % 11;
                if (d != s[n] - '0') return false;
            }
            return true;
        }
    }
}
