// Stand-in for the NF-e issuing service that 008 clsInvoicy calls through its SOAP client
// wsInvoicy.recepcaoSoapPortClient (operation Execute), for this project's tests and runs. It listens
// on 127.0.0.1 over TLS with a self-signed certificate for 127.0.0.1/localhost that it makes at each
// start, writing its public part to <folder>/invoicy.pem; the setting URL of the section InvoicyWS
// (the NF-e settings screen) points the program at https://127.0.0.1:<port>/.
//   dotnet Invoicy.dll [port] [folder] [partner key] [CNPJ:company key ...]
//   (default 8796, the current folder, PARCEIRO01 and 11222333000181:CHAVE01)
// Every request carries the partner key (EmpPK) and EmpCK, the MD5 of the company's key followed by
// the document; the company is the issuer CNPJ the document names. Wrong partner key (code 201), an
// unknown company (202) or a wrong hash (203) refuse the message; a document it cannot read or does
// not serve gets 204. Otherwise the message is processed (100) and its document answers with the
// SEFAZ situation:
//  - Envio (an NF-e): required fields (issuer, number, series, UF, emission date, recipient, items
//    with code, description, CFOP and value, total) else 225; a number and series already used or
//    inutilised by the issuer 539/206; else the access key is made (check digit modulo 11), a
//    protocol number given and the note authorised (100), answered with its nfeProc XML and a
//    one-page DANFE PDF, and kept.
//  - EnvioEvento: the note (issuer, number, series) must be held (217) and not cancelled (218);
//    110111 cancellation with a justification of 15 characters or more (else 225) cancels it
//    (135, the note's situation becomes 101); 110110 CC-e with a correction of 15 to 1000
//    characters registers it with the next sequence (135); 110130 delivery receipt with the
//    receiver's document and name, the delivery time and the proof's hash (else 225) registers it
//    (135) under the sequence sent, and 110131 cancels the receipt whose protocol it names (else
//    494); any other event 490.
//  - Inutilizacao: a range first <= last, a justification of 15 characters or more, no number in
//    it used or inutilised: homologated (102).
//  - Consulta by access key: 44 digits with a valid check digit else 236; not held 217; else the
//    note's situation (100 or 101) with its XML and/or PDF as ParametrosConsulta asks.
// All is kept in memory for as long as it runs.
// The connector (clsInvoicy's files path): dotnet Invoicy.dll conector <Envio> <Retorno> <XML> <PDF> [partner key]
// [CNPJ:company key ...] watches Envio for each request <id>.xml (the document, with its keys ChaveParceiro and
// ChaveAcesso inside, then its parameters) and does the same work on it: the answer goes to Retorno/<id>-ret.xml,
// the note's XML and DANFE to <XML>/<id>.xml and <PDF>/<id>.pdf (the connector's Arquivos\XML and Arquivos\PDF);
// a refused message to Envio/Erro/<id>/ (the request and Erro.log).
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

namespace InvoicyStandIn
{
    /// <summary>
    /// Imitates an NF-e issuing service, reachable either over HTTPS or through a folder connector,
    /// and keeps every note, inutilised range and protocol counter in static memory. Main reads the
    /// partner and company keys, then either runs the folder loop in Conector or accepts TLS
    /// connections, each served on its own task. Both paths check the partner key, the issuer's
    /// company and its key, then call Documento under a lock on Notas, which serialises every
    /// change to the shared lists and to Protocolos. Documento picks Autorizar, Evento, Inutilizar
    /// or Consultar by the document's root name; a Recusa thrown there becomes an answer carrying
    /// that code as SitCodigo.
    /// </summary>
    class Nota
    {
        public string Cnpj, Numero, Serie, Chave, Protocolo, Xml, ProtCE = "";
        public int Situacao = 100, SeqCCe;
        public decimal Total;
        public DateTime Emissao;
    }

    class Recusa : Exception { public readonly int Codigo; public Recusa(int codigo, string msg) : base(msg) { Codigo = codigo; } }

    static class Program
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static string Parceiro = "PARCEIRO01";
        static readonly Dictionary<string, string> Empresas = new Dictionary<string, string>();
        static readonly List<Nota> Notas = new List<Nota>();
        static readonly List<(string Cnpj, string Serie, long De, long Ate)> Inutilizadas = new List<(string, string, long, long)>();
        static long Protocolos;

        static void Main(string[] args)
        {
            // The connector's three more folders come before the keys.
            int k = args.Length > 4 && args[0] == "conector" ? 3 : 0;
            if (args.Length > 2 + k) Parceiro = args[2 + k];
            foreach (string e in args.Length > 3 + k ? args.Skip(3 + k) : new[] { "11222333000181:CHAVE01" })
                Empresas[e.Split(':')[0]] = e.Substring(e.IndexOf(':') + 1);
            Protocolos = long.Parse(DateTime.Now.ToString("yyMMdd", Inv)) * 1000000;
            if (k > 0) Conector(args[1], args[2], args[3], args[4]);
            int porta = args.Length > 0 ? int.Parse(args[0]) : 8796;
            string pasta = args.Length > 1 ? args[1] : Directory.GetCurrentDirectory();
            X509Certificate2 cert = Certificado(Path.Combine(pasta, "invoicy.pem"));
            var listener = new TcpListener(IPAddress.Loopback, porta);
            listener.Start();
            Console.WriteLine("Invoicy stand-in listening on https://127.0.0.1:" + porta + "/ certificate " + Path.Combine(pasta, "invoicy.pem"));
            while (true)
            {
                TcpClient cliente = listener.AcceptTcpClient();
                Task.Run(() => Atender(cliente, cert));
            }
        }

        // A new key and self-signed certificate for 127.0.0.1 and localhost; its public part in PEM goes to sArquivo.
        // Its subject is its own, as Mono's user store files a root under the hash of its subject.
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
                    {
                        string linha = Linha(ssl);
                        if (string.IsNullOrEmpty(linha)) return;
                        var cab = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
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
                        try
                        {
                            if (!linha.StartsWith("POST ", StringComparison.Ordinal)) throw new InvalidOperationException("Use POST.");
                            lock (Notas) resposta = Soap(Encoding.UTF8.GetString(corpo));
                        }
                        catch (Exception ex) { status = 500; resposta = Falha(ex.Message); }
                        byte[] dados = Encoding.UTF8.GetBytes(resposta);
                        Escrever(ssl, Encoding.ASCII.GetBytes("HTTP/1.1 " + status + (status == 200 ? " OK" : " Internal Server Error") +
                            "\r\nContent-Type: text/xml; charset=utf-8\r\nContent-Length: " + dados.Length + "\r\nConnection: close\r\n\r\n"));
                        Escrever(ssl, dados);
                    }
                }
            }
            catch (Exception ex) { Console.Error.WriteLine(ex.Message); }
        }

        static void Conector(string envio, string retorno, string pastaXml, string pastaPdf)
        {
            Directory.CreateDirectory(envio);
            Directory.CreateDirectory(retorno);
            Console.WriteLine("Invoicy connector stand-in listening on the folder " + envio);
            while (true)
            {
                System.Threading.Thread.Sleep(100);
                foreach (string arq in Directory.GetFiles(envio, "*.xml"))
                {
                    string id = Path.GetFileNameWithoutExtension(arq), texto;
                    try { texto = File.ReadAllText(arq); File.Delete(arq); } catch (IOException) { continue; }
                    try
                    {
                        var leitor = System.Xml.XmlReader.Create(new StringReader(texto), new System.Xml.XmlReaderSettings { ConformanceLevel = System.Xml.ConformanceLevel.Fragment });
                        XElement doc, par = null;
                        try
                        {
                            leitor.MoveToContent();
                            doc = (XElement)XNode.ReadFrom(leitor);
                            if (leitor.MoveToContent() == System.Xml.XmlNodeType.Element) par = (XElement)XNode.ReadFrom(leitor);
                        }
                        catch (System.Xml.XmlException) { throw new Recusa(204, "Documento não é um XML válido"); }
                        if (Valor(doc, "ChaveParceiro") != Parceiro) throw new Recusa(201, "Chave do parceiro inválida");
                        string cnpj = Emissor(doc);
                        if (!Empresas.TryGetValue(cnpj, out string chave)) throw new Recusa(202, "Empresa não cadastrada: " + cnpj);
                        if (Valor(doc, "ChaveAcesso") != chave) throw new Recusa(203, "Chave da empresa inválida");
                        XElement resp;
                        lock (Notas) resp = Documento(doc, cnpj, par);
                        string xml = Valor(resp, "DocXMLBase64"), pdf = Valor(resp, "DocPDFBase64");
                        var caminhos = new XElement("CaminhoArquivos");
                        if (xml != "") caminhos.Add(new XElement("CaminhoXML", Gravar(Path.Combine(pastaXml, id + ".xml"), xml)));
                        if (pdf != "") caminhos.Add(new XElement("CaminhoPDF", Gravar(Path.Combine(pastaPdf, id + ".pdf"), pdf)));
                        if (caminhos.HasElements) resp.Add(caminhos);
                        File.WriteAllText(Path.Combine(retorno, id + ".tmp"), resp.ToString(SaveOptions.DisableFormatting));
                        File.Move(Path.Combine(retorno, id + ".tmp"), Path.Combine(retorno, id + "-ret.xml"));
                    }
                    catch (Recusa r)
                    {
                        string erro = Path.Combine(envio, "Erro", id);
                        Directory.CreateDirectory(erro);
                        File.WriteAllText(Path.Combine(erro, id + ".xml"), texto);
                        File.WriteAllText(Path.Combine(erro, "Erro.log"), r.Codigo + " - " + r.Message);
                    }
                }
            }
        }

        // A Base64 content written to its file; the file's path.
        static string Gravar(string sArquivo, string sBase64)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(sArquivo));
            File.WriteAllBytes(sArquivo, Convert.FromBase64String(sBase64));
            return sArquivo;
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

        static XElement Filho(XElement e, string nome) => e?.Elements().FirstOrDefault(x => x.Name.LocalName == nome);
        static string Valor(XElement e, string nome) => Filho(e, nome)?.Value.Trim() ?? "";

        // The Execute operation: each document of Dados is answered in the message; a refusal of the
        // message (partner, company, hash, unreadable document) answers its code without documents.
        static string Soap(string sXml)
        {
            XElement op = XDocument.Parse(sXml).Root.Elements().First(e => e.Name.LocalName == "Body").Elements().First();
            if (op.Name.LocalName != "Execute") throw new InvalidOperationException("Operação " + op.Name.LocalName + " não existe.");
            XNamespace ns = op.Name.Namespace;
            XElement env = Filho(op, "Invoicyrecepcao") ?? throw new InvalidOperationException("Invoicyrecepcao não informado.");
            XElement cab = Filho(env, "Cabecalho");
            int codigo = 100;
            string descricao = "Processado";
            var docs = new List<string>();
            try
            {
                if (Valor(cab, "EmpPK") != Parceiro) throw new Recusa(201, "Chave do parceiro inválida");
                foreach (XElement item in Filho(env, "Dados")?.Elements() ?? Enumerable.Empty<XElement>())
                {
                    string sDoc = Valor(item, "Documento");
                    XElement doc;
                    try { doc = XElement.Parse(sDoc); }
                    catch (Exception) { throw new Recusa(204, "Documento não é um XML válido"); }
                    string cnpj = Emissor(doc);
                    if (!Empresas.TryGetValue(cnpj, out string chave)) throw new Recusa(202, "Empresa não cadastrada: " + cnpj);
                    if (!string.Equals(Md5(chave + sDoc), Valor(cab, "EmpCK"), StringComparison.OrdinalIgnoreCase)) throw new Recusa(203, "Chave da empresa inválida");
                    XElement par = null;
                    try { if (Valor(item, "Parametros") != "") par = XElement.Parse(Valor(item, "Parametros")); } catch (Exception) { }
                    docs.Add(Documento(doc, cnpj, par).ToString(SaveOptions.DisableFormatting));
                }
            }
            catch (Recusa r) { codigo = r.Codigo; descricao = r.Message; docs.Clear(); }
            var msg = new XElement(ns + "MensagemItem", new XElement(ns + "Codigo", codigo), new XElement(ns + "Descricao", descricao));
            if (docs.Count > 0)
                msg.Add(new XElement(ns + "Documentos", docs.Select(d => new XElement(ns + "DocumentosItem", new XElement(ns + "Documento", d)))));
            return new XElement(XName.Get("Envelope", Env), new XAttribute(XNamespace.Xmlns + "s", Env),
                new XElement(XName.Get("Body", Env),
                    new XElement(ns + "ExecuteResponse",
                        new XElement(ns + "Invoicyretorno", new XElement(ns + "Mensagem", msg))))).ToString(SaveOptions.DisableFormatting);
        }

        // The issuer the document names.
        static string Emissor(XElement doc)
        {
            switch (doc.Name.LocalName)
            {
                case "Envio": return Valor(Filho(doc, "emit"), "CNPJ_emit");
                case "EnvioEvento": return Valor(Filho(doc, "Evento"), "NtfCnpjEmissor");
                case "Inutilizacao": return Valor(doc, "CnpjEmissor");
                case "Consulta": return Valor(doc, "CnpjEmissor");
                default: throw new Recusa(204, "Documento não tratado: " + doc.Name.LocalName);
            }
        }

        static XElement Documento(XElement doc, string cnpj, XElement par)
        {
            try
            {
                switch (doc.Name.LocalName)
                {
                    case "Envio": return Autorizar(doc, cnpj);
                    case "EnvioEvento": return Evento(doc, cnpj);
                    case "Inutilizacao": return Inutilizar(doc, cnpj);
                    default: return Consultar(doc, par);
                }
            }
            catch (Recusa r) { return Resposta(r.Codigo, r.Message); }
        }

        static XElement Resposta(int sit, string desc, params object[] campos) =>
            new XElement("Documento", campos, new XElement("Situacao", new XElement("SitCodigo", sit), new XElement("SitDescricao", desc)));

        static XElement NotaDoc(Nota n, int sit, string desc, bool xml = true, bool pdf = true) =>
            Resposta(sit, desc, new XElement("DocModelo", "55"), new XElement("DocNumero", n.Numero), new XElement("DocSerie", n.Serie),
                new XElement("DocChaAcesso", n.Chave), new XElement("DocProtocolo", n.Protocolo),
                new XElement("DocDhAut", n.Emissao.ToString("yyyy-MM-ddTHH:mm:ss", Inv)),
                xml ? new XElement("DocXMLBase64", Convert.ToBase64String(Encoding.UTF8.GetBytes(n.Xml))) : null,
                pdf ? new XElement("DocPDFBase64", Convert.ToBase64String(Danfe(n))) : null);

        static Nota Achar(string cnpj, string numero, string serie) =>
            Notas.FirstOrDefault(n => n.Cnpj == cnpj && long.Parse(n.Numero) == Num(numero) && int.Parse(n.Serie) == (int)Num(serie));

        static long Num(string s) => long.TryParse((s ?? "").Trim(), out long v) ? v : -1;

        static XElement Autorizar(XElement doc, string cnpj)
        {
            XElement ide = Filho(doc, "ide"), dest = Filho(doc, "dest");
            var faltam = new List<string>();
            if (cnpj.Length != 14) faltam.Add("CNPJ_emit");
            foreach (string c in new[] { "cUF", "nNF", "serie", "dhEmi" }) if (Valor(ide, c) == "") faltam.Add(c);
            if (dest == null || (Valor(dest, "CNPJ_dest") + Valor(dest, "CPF_dest") + Valor(dest, "idEstrangeiro")) == "" || Valor(dest, "xNome_dest") == "") faltam.Add("dest");
            var itens = Filho(doc, "det")?.Elements().ToList() ?? new List<XElement>();
            if (itens.Count == 0) faltam.Add("det");
            foreach (XElement it in itens)
                foreach (string c in new[] { "cProd", "xProd", "CFOP", "vProd" })
                    if (Valor(Filho(it, "prod"), c) == "") { faltam.Add("det/prod/" + c); break; }
            string vNF = Valor(Filho(Filho(doc, "total"), "ICMStot"), "vNF");
            if (vNF == "") faltam.Add("vNF");
            if (faltam.Count > 0) throw new Recusa(225, "Falha no Schema XML: " + string.Join(", ", faltam.Distinct()));
            string numero = Valor(ide, "nNF"), serie = Valor(ide, "serie");
            if (Num(numero) <= 0 || Num(serie) < 0) throw new Recusa(225, "Falha no Schema XML: nNF/serie");
            if (Achar(cnpj, numero, serie) != null) throw new Recusa(539, "Duplicidade de NF-e");
            if (Inutilizadas.Any(i => i.Cnpj == cnpj && Num(i.Serie) == Num(serie) && Num(numero) >= i.De && Num(numero) <= i.Ate)) throw new Recusa(206, "NF-e já está inutilizada");
            // An unreadable dhEmi falls back to the current time here, whereas SEFAZ's schema
            // check refuses a malformed emission date.
            DateTime emissao = DateTime.TryParse(Valor(ide, "dhEmi"), Inv, DateTimeStyles.None, out DateTime d) ? d : DateTime.Now;
            string cNF = Valor(ide, "cNF");
            if (cNF == "") cNF = ((Num(numero) * 7919 + 13) % 100000000).ToString("00000000", Inv);
            string tpEmis = Valor(ide, "tpEmis"), cUF = Valor(ide, "cUF");
            string chave43 = cUF.PadLeft(2, '0') + emissao.ToString("yyMM", Inv) + cnpj + "55" + Num(serie).ToString("000", Inv) +
                             Num(numero).ToString("000000000", Inv) + (tpEmis == "" ? "1" : tpEmis) + cNF.PadLeft(8, '0').Substring(0, 8);
            var n = new Nota
            {
                Cnpj = cnpj, Numero = Num(numero).ToString(Inv), Serie = Num(serie).ToString(Inv), Emissao = emissao,
                Chave = chave43 + Dv(chave43), Protocolo = "1" + cUF.PadLeft(2, '0') + (++Protocolos).ToString("000000000000", Inv),
                Total = decimal.TryParse(vNF, NumberStyles.Number, Inv, out decimal v) ? v : 0m
            };
            var nfe = new XElement(doc) { Name = "infNFe" };
            nfe.SetAttributeValue("Id", "NFe" + n.Chave);
            // The kept nfeProc is the sent document renamed infNFe, with no Signature element,
            // unlike an nfeProc authorised by SEFAZ, where infNFe is signed by the issuer.
            n.Xml = new XElement("nfeProc", new XAttribute("versao", "4.00"), new XElement("NFe", nfe),
                new XElement("protNFe", new XElement("infProt", new XElement("chNFe", n.Chave), new XElement("nProt", n.Protocolo),
                    new XElement("cStat", 100), new XElement("xMotivo", "Autorizado o uso da NF-e")))).ToString(SaveOptions.DisableFormatting);
            Notas.Add(n);
            return NotaDoc(n, 100, "Autorizado o uso da NF-e");
        }

        static XElement Evento(XElement doc, string cnpj)
        {
            XElement ev = Filho(doc, "Evento"), inf = Filho(ev, "EveInf"), det = Filho(inf, "Evedet");
            Nota n = Achar(cnpj, Valor(ev, "NtfNumero"), Valor(ev, "NtfSerie")) ?? throw new Recusa(217, "NF-e não consta na base de dados");
            if (n.Situacao == 101) throw new Recusa(218, "NF-e já está cancelada");
            string tipo = Valor(inf, "EveTp");
            string texto;
            if (tipo == "110111")
            {
                // Only the justification is checked here, while SEFAZ's cancellation event also
                // carries the note's authorisation protocol.
                texto = Valor(det, "EvexJust");
                if (texto.Length < 15) throw new Recusa(225, "Falha no Schema XML: justificativa com menos de 15 caracteres");
                n.Situacao = 101;
            }
            else if (tipo == "110110")
            {
                texto = Valor(det, "EveCorrecao");
                if (texto.Length < 15 || texto.Length > 1000) throw new Recusa(225, "Falha no Schema XML: correção com 15 a 1000 caracteres");
                n.SeqCCe++;
            }
            else if (tipo == "110130")
            {
                XElement ce = Filho(det, "ComprovanteEntrega");
                var faltam = new[] { "nDoc", "xNome", "dhEntrega", "hashEntrega" }.Where(c => Valor(ce, c) == "").ToList();
                if (faltam.Count > 0) throw new Recusa(225, "Falha no Schema XML: " + string.Join(", ", faltam));
                texto = Valor(det, "EveDesc");
            }
            else if (tipo == "110131")
            {
                if (n.ProtCE == "" || Valor(Filho(det, "ComprovanteEntrega"), "nProtCE") != n.ProtCE) throw new Recusa(494, "Comprovante de Entrega inexistente para o protocolo informado");
                texto = Valor(det, "EveDesc");
            }
            else throw new Recusa(490, "Tipo de evento não tratado: " + tipo);
            string prot = "1" + n.Chave.Substring(0, 2) + (++Protocolos).ToString("000000000000", Inv);
            if (tipo == "110130") n.ProtCE = prot;
            else if (tipo == "110131") n.ProtCE = "";
            long seq = tipo == "110110" ? n.SeqCCe : tipo == "110111" ? 1 : Math.Max(1, Num(Valor(inf, "EvenSeq")));
            string xml = new XElement("procEventoNFe", new XElement("evento", new XElement("chNFe", n.Chave), new XElement("tpEvento", tipo),
                new XElement("nSeqEvento", seq), new XElement("xJust", texto)),
                new XElement("retEvento", new XElement("cStat", 135), new XElement("nProt", prot))).ToString(SaveOptions.DisableFormatting);
            return Resposta(135, "Evento registrado e vinculado a NF-e", new XElement("DocModelo", "55"), new XElement("DocNumero", n.Numero),
                new XElement("DocSerie", n.Serie), new XElement("DocChaAcesso", n.Chave), new XElement("DocProtocolo", prot),
                new XElement("DocEveTp", tipo), new XElement("DocEvenSeq", seq),
                new XElement("DocXMLBase64", Convert.ToBase64String(Encoding.UTF8.GetBytes(xml))));
        }

        static XElement Inutilizar(XElement doc, string cnpj)
        {
            long de = Num(Valor(doc, "NumeroInicial")), ate = Num(Valor(doc, "NumeroFinal"));
            string serie = Valor(doc, "Serie");
            if (de <= 0 || ate < de || Num(serie) < 0) throw new Recusa(225, "Falha no Schema XML: faixa de numeração");
            if (Valor(doc, "Justificativa").Length < 15) throw new Recusa(225, "Falha no Schema XML: justificativa com menos de 15 caracteres");
            if (Notas.Any(x => x.Cnpj == cnpj && Num(x.Serie) == Num(serie) && Num(x.Numero) >= de && Num(x.Numero) <= ate)) throw new Recusa(241, "Um número da faixa já foi utilizado");
            if (Inutilizadas.Any(i => i.Cnpj == cnpj && Num(i.Serie) == Num(serie) && de <= i.Ate && ate >= i.De)) throw new Recusa(256, "Uma NF-e da faixa já está inutilizada");
            Inutilizadas.Add((cnpj, serie, de, ate));
            string prot = "1" + (++Protocolos).ToString("00000000000000", Inv);
            string id = "ID" + cnpj + Num(serie).ToString("000", Inv) + de.ToString("000000000", Inv) + ate.ToString("000000000", Inv);
            string xml = new XElement("procInutNFe", new XElement("infInut", new XAttribute("Id", id), new XElement("CNPJ", cnpj),
                new XElement("serie", serie), new XElement("nNFIni", de), new XElement("nNFFin", ate), new XElement("xJust", Valor(doc, "Justificativa")),
                new XElement("cStat", 102), new XElement("nProt", prot))).ToString(SaveOptions.DisableFormatting);
            return Resposta(102, "Inutilização de número homologado", new XElement("DocModelo", "55"), new XElement("DocNumero", de),
                new XElement("DocSerie", serie), new XElement("DocChaAcesso", id), new XElement("DocProtocolo", prot),
                new XElement("DocXMLBase64", Convert.ToBase64String(Encoding.UTF8.GetBytes(xml))));
        }

        static XElement Consultar(XElement doc, XElement par)
        {
            string chave = Valor(doc, "ChaveAcesso");
            if (chave.Length != 44 || !chave.All(char.IsDigit) || Dv(chave.Substring(0, 43)) != chave.Substring(43))
                throw new Recusa(236, "Chave de Acesso inválida");
            Nota n = Notas.FirstOrDefault(x => x.Chave == chave) ?? throw new Recusa(217, "NF-e não consta na base de dados");
            return NotaDoc(n, n.Situacao, n.Situacao == 101 ? "Cancelamento de NF-e homologado" : "Autorizado o uso da NF-e",
                par == null || Valor(par, "XMLCompleto") != "N", par != null && Valor(par, "PDFBase64") == "S");
        }

        // The access key's check digit: modulo 11 with weights 2 to 9 from the right; 10 and 11 give 0.
        static string Dv(string s)
        {
            int soma = 0, peso = 2;
            for (int i = s.Length - 1; i >= 0; i--) { soma += (s[i] - '0') * peso; peso = peso == 9 ? 2 : peso + 1; }
            int dv = 11 - soma % 11;
            return (dv >= 10 ? 0 : dv).ToString(Inv);
        }

        static string Md5(string s)
        {
            using (MD5 md5 = MD5.Create())
                return string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(s)).Select(b => b.ToString("x2", Inv)));
        }

        // A one-page PDF naming the note: its key, number, series, protocol and total.
        static byte[] Danfe(Nota n)
        {
            // The page holds these four lines of text only, with none of a DANFE's layout or the
            // access key's barcode.
            string texto = "BT /F1 11 Tf 50 780 Td (DANFE - NF-e " + n.Numero + " Serie " + n.Serie + ") Tj 0 -18 Td (Chave " + n.Chave +
                           ") Tj 0 -18 Td (Protocolo " + n.Protocolo + ") Tj 0 -18 Td (Total " + n.Total.ToString("0.00", Inv) + ") Tj ET";
            var objs = new[] { "<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " + texto.Length + " >>\nstream\n" + texto + "\nendstream", "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
            var sb = new StringBuilder("%PDF-1.4\n");
            var pos = new List<int>();
            for (int i = 0; i < objs.Length; i++) { pos.Add(sb.Length); sb.Append(i + 1).Append(" 0 obj\n").Append(objs[i]).Append("\nendobj\n"); }
            int xref = sb.Length;
            sb.Append("xref\n0 ").Append(objs.Length + 1).Append("\n0000000000 65535 f \n");
            foreach (int p in pos) sb.Append(p.ToString("0000000000", Inv)).Append(" 00000 n \n");
            sb.Append("trailer\n<< /Size ").Append(objs.Length + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return Encoding.ASCII.GetBytes(sb.ToString());
        }
    }
}
