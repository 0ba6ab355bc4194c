// Stand-in for the SEFAZ NF-e web services that 035 (WSSefaz.Sefaz) calls, for this project's tests
// and runs. It is no tax authority: it authorizes nothing and holds only the NF-e files put in its
// data folder. It listens on 127.0.0.1 (port from the command line, default 8788); the setting
// WSSEFAZ_SERVIDOR=http://127.0.0.1:<port> points the program at it.
//   dotnet Sefaz.dll [port] [data folder]
// Each *.xml in the data folder is an authorized NF-e (nfeProc), found by its access key.
// SOAP 1.2, whatever the address; the message decides:
// - envEvento (NFeRecepcaoEvento4): each event must carry a valid XML signature (297), name an NF-e
//   held here (217) and not repeat (573); then it is registered (135).
// - distDFeInt with consChNFe (NFeDistribuicaoDFe): the NF-e must be held (137) and name the asking
//   CNPJ as its recipient (640). Until that recipient has registered an event for it, the answer is
//   the summary (resNFe); after, the whole nfeProc, gzip and base64 as docZip (138).
// - distDFeInt with distNSU (NFeDistribuicaoDFe): the NF-e held whose recipient is the asking CNPJ, each at
//   its NSU (its place among the data folder's files, by name) after ultNSU, as above (138), or none (137).
// Any other message answers a SOAP fault.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Xml;

namespace SefazStandIn
{
    static class Program
    {
        const string NFe = "http://www.portalfiscal.inf.br/nfe";
        const string Soap = "http://www.w3.org/2003/05/soap-envelope";
        static readonly HashSet<string> Eventos = new HashSet<string>();
        static readonly HashSet<string> Manifestadas = new HashSet<string>();
        static string Pasta;
        static long Nsu;

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8788;
            Pasta = args.Length > 1 ? args[1] : Path.Combine(AppContext.BaseDirectory, "data");
            Directory.CreateDirectory(Pasta);
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("SEFAZ stand-in listening on 127.0.0.1:" + port);
            while (true)
            {
                var ctx = listener.GetContext();
                string resposta;
                int status = 200;
                try { resposta = Atender(ctx.Request); }
                catch (Exception ex) { status = 500; resposta = Envelope("<soap:Fault><soap:Code><soap:Value>soap:Receiver</soap:Value></soap:Code><soap:Reason><soap:Text xml:lang=\"pt\">" + WebUtility.HtmlEncode(ex.Message) + "</soap:Text></soap:Reason></soap:Fault>"); }
                byte[] corpo = Encoding.UTF8.GetBytes(resposta);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = "application/soap+xml; charset=utf-8";
                ctx.Response.ContentLength64 = corpo.Length;
                ctx.Response.OutputStream.Write(corpo, 0, corpo.Length);
                ctx.Response.Close();
            }
        }

        static string Atender(HttpListenerRequest req)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            using (var leitor = new StreamReader(req.InputStream, Encoding.UTF8)) doc.LoadXml(leitor.ReadToEnd());
            if (doc.GetElementsByTagName("envEvento", NFe).Count > 0)
                return Envelope("<nfeResultMsg xmlns=\"" + NFe + "/wsdl/NFeRecepcaoEvento4\">" + Evento((XmlElement)doc.GetElementsByTagName("envEvento", NFe)[0]) + "</nfeResultMsg>");
            if (doc.GetElementsByTagName("distDFeInt", NFe).Count > 0)
                return Envelope("<nfeDistDFeInteresseResponse xmlns=\"" + NFe + "/wsdl/NFeDistribuicaoDFe\"><nfeDistDFeInteresseResult>" +
                    Distribuicao((XmlElement)doc.GetElementsByTagName("distDFeInt", NFe)[0]) + "</nfeDistDFeInteresseResult></nfeDistDFeInteresseResponse>");
            throw new InvalidOperationException("Mensagem nao reconhecida: " + doc.DocumentElement?.LocalName);
        }

        static string Evento(XmlElement env)
        {
            var sb = new StringBuilder();
            string orgao = "", amb = "";
            foreach (XmlElement evento in env.GetElementsByTagName("evento", NFe))
            {
                var inf = (XmlElement)evento.GetElementsByTagName("infEvento", NFe)[0];
                string ch = Texto(inf, "chNFe"), cnpj = Texto(inf, "CNPJ"), tp = Texto(inf, "tpEvento"), seq = Texto(inf, "nSeqEvento");
                orgao = Texto(inf, "cOrgao");
                amb = Texto(inf, "tpAmb");
                string cStat, xMotivo, prot = "";
                if (!Assinado(evento, inf.GetAttribute("Id"))) { cStat = "297"; xMotivo = "Rejeicao: Assinatura difere do calculado"; }
                else if (Achar(ch) == null) { cStat = "217"; xMotivo = "Rejeicao: NF-e inexistente na base de dados da SEFAZ"; }
                else if (!Eventos.Add(cnpj + "|" + ch + "|" + tp + "|" + seq)) { cStat = "573"; xMotivo = "Rejeicao: Duplicidade de evento"; }
                else
                {
                    Manifestadas.Add(cnpj + "|" + ch);
                    cStat = "135"; xMotivo = "Evento registrado e vinculado a NF-e"; prot = "9" + DateTime.Now.ToString("yyMMddHHmmss") + Eventos.Count.ToString("00");
                }
                sb.Append("<retEvento versao=\"1.00\"><infEvento><tpAmb>" + amb + "</tpAmb><verAplic>STANDIN</verAplic><cOrgao>" + orgao + "</cOrgao><cStat>" + cStat +
                    "</cStat><xMotivo>" + xMotivo + "</xMotivo><chNFe>" + ch + "</chNFe><tpEvento>" + tp + "</tpEvento><nSeqEvento>" + seq +
                    "</nSeqEvento><dhRegEvento>" + Agora() + "</dhRegEvento><nProt>" + prot + "</nProt></infEvento></retEvento>");
            }
            return "<retEnvEvento xmlns=\"" + NFe + "\" versao=\"1.00\"><idLote>" + Texto(env, "idLote") + "</idLote><tpAmb>" + amb + "</tpAmb><verAplic>STANDIN</verAplic><cOrgao>" + orgao +
                "</cOrgao><cStat>128</cStat><xMotivo>Lote de evento processado</xMotivo>" + sb + "</retEnvEvento>";
        }

        static string Distribuicao(XmlElement dist)
        {
            string amb = Texto(dist, "tpAmb"), cnpj = Texto(dist, "CNPJ"), ch = Texto(dist, "chNFe");
            Func<string, string, string, string> ret = (cStat, xMotivo, lote) => "<retDistDFeInt xmlns=\"" + NFe + "\" versao=\"1.01\"><tpAmb>" + amb +
                "</tpAmb><verAplic>STANDIN</verAplic><cStat>" + cStat + "</cStat><xMotivo>" + xMotivo + "</xMotivo><dhResp>" + Agora() + "</dhResp><ultNSU>" +
                Nsu.ToString("000000000000000") + "</ultNSU><maxNSU>" + Nsu.ToString("000000000000000") + "</maxNSU>" + lote + "</retDistDFeInt>";
            if (dist.GetElementsByTagName("distNSU", NFe).Count > 0)
            {
                var lote = new StringBuilder();
                string[] arquivos = Directory.GetFiles(Pasta, "*.xml").OrderBy(a => a, StringComparer.Ordinal).ToArray();
                long ult = long.Parse(Texto(dist, "ultNSU")), nsu = ult;
                for (long i = ult + 1; i <= arquivos.Length; i++)
                {
                    var nota = new XmlDocument();
                    try { nota.Load(arquivos[i - 1]); } catch (XmlException) { continue; }
                    if (Texto((XmlElement)nota.GetElementsByTagName("dest", NFe)[0], "CNPJ") != cnpj) continue;
                    lote.Append(DocZip(nota, arquivos[i - 1], cnpj, nsu = i));
                }
                return "<retDistDFeInt xmlns=\"" + NFe + "\" versao=\"1.01\"><tpAmb>" + amb + "</tpAmb><verAplic>STANDIN</verAplic><cStat>" + (lote.Length > 0 ? "138</cStat><xMotivo>Documento localizado" : "137</cStat><xMotivo>Nenhum documento localizado") +
                    "</xMotivo><dhResp>" + Agora() + "</dhResp><ultNSU>" + (lote.Length > 0 ? nsu : arquivos.Length).ToString("000000000000000") + "</ultNSU><maxNSU>" + arquivos.Length.ToString("000000000000000") + "</maxNSU>" +
                    (lote.Length > 0 ? "<loteDistDFeInt>" + lote + "</loteDistDFeInt>" : "") + "</retDistDFeInt>";
            }
            if (dist.GetElementsByTagName("consChNFe", NFe).Count == 0) throw new InvalidOperationException("Consulta nao suportada: somente consChNFe e distNSU");
            string arquivo = Achar(ch);
            if (arquivo == null) return ret("137", "Nenhum documento localizado", "");
            var nfe = new XmlDocument();
            nfe.Load(arquivo);
            var dest = (XmlElement)nfe.GetElementsByTagName("dest", NFe)[0];
            if (dest == null || Texto(dest, "CNPJ") != cnpj) return ret("640", "Rejeicao: CNPJ/CPF do interessado nao possui permissao para consultar esta NF-e", "");
            Nsu++;
            return ret("138", "Documento localizado", "<loteDistDFeInt>" + DocZip(nfe, arquivo, cnpj, Nsu) + "</loteDistDFeInt>");
        }

        // The NF-e as the recipient may have it: the summary until it registered an event, then the whole nfeProc.
        static string DocZip(XmlDocument nfe, string arquivo, string cnpj, long nsu)
        {
            string ch = Texto(nfe.DocumentElement, "chNFe");
            if (ch == "") ch = ((XmlElement)nfe.GetElementsByTagName("infNFe", NFe)[0]).GetAttribute("Id").Substring(3);
            string schema, xml;
            if (Manifestadas.Contains(cnpj + "|" + ch)) { schema = "procNFe_v4.00.xsd"; xml = File.ReadAllText(arquivo, Encoding.UTF8); }
            else
            {
                var emit = (XmlElement)nfe.GetElementsByTagName("emit", NFe)[0];
                schema = "resNFe_v1.01.xsd";
                xml = "<resNFe xmlns=\"" + NFe + "\" versao=\"1.01\"><chNFe>" + ch + "</chNFe><CNPJ>" + Texto(emit, "CNPJ") + "</CNPJ><xNome>" + WebUtility.HtmlEncode(Texto(emit, "xNome")) +
                    "</xNome><dhEmi>" + Texto(nfe.DocumentElement, "dhEmi") + "</dhEmi><vNF>" + Texto(nfe.DocumentElement, "vNF") + "</vNF><cSitNFe>1</cSitNFe></resNFe>";
            }
            var mem = new MemoryStream();
            using (var zip = new GZipStream(mem, CompressionMode.Compress)) { byte[] b = Encoding.UTF8.GetBytes(xml); zip.Write(b, 0, b.Length); }
            return "<docZip NSU=\"" + nsu.ToString("000000000000000") + "\" schema=\"" + schema + "\">" + Convert.ToBase64String(mem.ToArray()) + "</docZip>";
        }

        // The NF-e file held for the key: its protocol's chNFe, or the Id of its infNFe.
        static string Achar(string ch)
        {
            foreach (string arquivo in Directory.GetFiles(Pasta, "*.xml"))
            {
                var nfe = new XmlDocument();
                try { nfe.Load(arquivo); } catch (XmlException) { continue; }
                var inf = (XmlElement)nfe.GetElementsByTagName("infNFe", NFe)[0];
                if (Texto(nfe.DocumentElement, "chNFe") == ch || (inf != null && inf.GetAttribute("Id") == "NFe" + ch)) return arquivo;
            }
            return null;
        }

        // The event's signature checks against the certificate it carries and covers its infEvento.
        static bool Assinado(XmlElement evento, string id)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(evento.OuterXml);
            var sig = doc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl);
            if (sig.Count == 0) return false;
            var signed = new SignedXml(doc);
            signed.LoadXml((XmlElement)sig[0]);
            var cert = signed.KeyInfo.OfType<KeyInfoX509Data>().SelectMany(x => x.Certificates.Cast<X509Certificate2>()).FirstOrDefault();
            return cert != null && signed.SignedInfo.References.Cast<Reference>().Any(r => r.Uri == "#" + id) && signed.CheckSignature(cert, true);
        }

        static string Texto(XmlElement e, string nome)
        {
            var n = e?.GetElementsByTagName(nome, NFe);
            return n != null && n.Count > 0 ? n[0].InnerText.Trim() : "";
        }

        static string Agora() => DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz");

        static string Envelope(string corpo) =>
            "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"" + Soap + "\"><soap:Body>" + corpo + "</soap:Body></soap:Envelope>";
    }
}
