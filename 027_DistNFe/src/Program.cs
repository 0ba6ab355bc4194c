/*
 * Downloads the NF-e issued to one CNPJ from the SEFAZ distribution service and saves each one as
 * a file. Main reads the folder, CNPJ, state, environment and certificate, then sets up the
 * distribution and event clients with the same certificate. It pages through the distribution by
 * NSU until ultNSU reaches maxNSU. Each docZip is unpacked by Abrir. A summary triggers a signed
 * Ciência da Operação event and then a query by key, while a full NF-e is written directly.
 * Distribuir rejects any reply status other than 137 or 138, and any exception ends the run with
 * exit code 1.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml;
using AssinaturaXML;

namespace DistNFe
{
    /// <summary>
    /// DistNfe.exe, as 035 FormDown runs it: "DistNfe.exe Entidade.xml" (the store's CNPJ, cUF, tpAmb, Pasta and its A1
    /// certificate, Certificado in Base64 with its Senha) or "DistNfe.exe &lt;pasta&gt;|&lt;CNPJ&gt;" (certificate chosen
    /// from the user's store). It asks the SEFAZ distribution for the NF-e issued to the CNPJ, confirms each summary's
    /// receipt (Ciência da Operação) and saves every whole NF-e as &lt;pasta&gt;\yyyy\MM\&lt;chave&gt;-nfeProc.xml of today.
    /// The environment setting WSSEFAZ_SERVIDOR, when given, replaces scheme and host of the service addresses.
    /// </summary>
    static class Program
    {
        const string NFe = "http://www.portalfiscal.inf.br/nfe";

        static int Main(string[] args)
        {
            try
            {
                if (args.Length == 0) throw new Exception("Uso: DistNfe Entidade.xml | DistNfe <pasta>|<CNPJ>");
                // The arguments are joined with spaces so that a folder path split by the shell at
                // its spaces comes back whole. sAmb defaults to "1" and an empty sUF leaves
                // cUFAutor out of the request.
                string sArg = string.Join(" ", args), sPasta, sCnpj, sUF = "", sAmb = "1";
                X509Certificate2 oCert;
                if (sArg.Contains("|"))
                {
                    // The split is at the last '|'; for example "C:\Notas Loja|11222333000144"
                    // gives the folder "C:\Notas Loja" and the CNPJ "11222333000144".
                    sPasta = sArg.Substring(0, sArg.LastIndexOf('|'));
                    sCnpj = sArg.Substring(sArg.LastIndexOf('|') + 1);
                    oCert = Certificado.SelecionarCertificado();
                    if (oCert == null) throw new Exception("Nenhum certificado selecionado.");
                }
                else
                {
                    if (!File.Exists(sArg)) throw new Exception("Arquivo não encontrado: " + sArg);
                    var oEnt = new XmlDocument();
                    oEnt.Load(sArg);
                    // Reads the trimmed text of a direct child of the root element, or "" when
                    // that child is missing.
                    Func<string, string> Campo = s => oEnt.DocumentElement[s]?.InnerText.Trim() ?? "";
                    sCnpj = Campo("CNPJ"); sUF = Campo("cUF"); sPasta = Campo("Pasta");
                    if (Campo("tpAmb") != "") sAmb = Campo("tpAmb");
                    oCert = Certificado.SelecionarCertificadoArquivo(Campo("Certificado"), Campo("Senha"));
                }
                // The base folder gets the current year and month appended, so "Pasta\" becomes
                // Pasta\<yyyy>\<MM>; only this month's folder is checked for existing files later.
                sPasta = Path.Combine(sPasta.TrimEnd('\\', '/'), DateTime.Now.ToString("yyyy"), DateTime.Now.ToString("MM"));
                Directory.CreateDirectory(sPasta);

                var oDist = new wsNFeDistDFeInteresse.NFeDistribuicaoDFe();
                var oEvento = new wsNFeRecepcaoEvento.NFeRecepcaoEvento4();
                oDist.Url = Servidor(oDist.Url);
                oEvento.Url = Servidor(oEvento.Url);
                // Both services authenticate with the same client certificate over TLS.
                oDist.ClientCertificates.Add(oCert);
                oEvento.ClientCertificates.Add(oCert);
                // The request is left unclosed on purpose: each call appends either distNSU or
                // consChNFe plus the closing </distDFeInt>.
                string sPedido = "<distDFeInt xmlns=\"" + NFe + "\" versao=\"1.01\"><tpAmb>" + sAmb + "</tpAmb>" + (sUF == "" ? "" : "<cUFAutor>" + sUF + "</cUFAutor>") + "<CNPJ>" + sCnpj + "</CNPJ>";
                int iGravados = 0;
                // The run starts from NSU zero (fifteen digits) on every execution.
                string sUltNSU = "000000000000000", sMaxNSU;
                do
                {
                    XmlElement oRet = Distribuir(oDist, sPedido + "<distNSU><ultNSU>" + sUltNSU + "</ultNSU></distNSU></distDFeInt>");
                    // Status 137 means nothing more to deliver; the break skips the loop test, so
                    // sMaxNSU is never read unassigned.
                    if (Texto(oRet, "cStat") == "137") break;
                    sUltNSU = Texto(oRet, "ultNSU");
                    sMaxNSU = Texto(oRet, "maxNSU");
                    // The schema attribute tells a summary (resNFe) from a full NF-e (procNFe);
                    // every other schema is unpacked but then ignored.
                    foreach (XmlElement oDoc in oRet.GetElementsByTagName("docZip", NFe))
                    {
                        var oXml = new XmlDocument();
                        oXml.LoadXml(Abrir(oDoc));
                        string sChave = Texto(oXml.DocumentElement, "chNFe");
                        // A summary whose file already exists in this month's folder gets no
                        // event, so a rerun does not confirm it twice.
                        if (oDoc.GetAttribute("schema").StartsWith("resNFe") && !File.Exists(Path.Combine(sPasta, sChave + "-nfeProc.xml")))
                        {
                            // The Id is "ID", the event type 210210, the 44-digit key and the
                            // sequence "01"; the signature references this Id.
                            string sId = "ID210210" + sChave + "01";
                            string sEnv = "<envEvento xmlns=\"" + NFe + "\" versao=\"1.00\"><idLote>1</idLote><evento versao=\"1.00\"><infEvento Id=\"" + sId + "\"><cOrgao>91</cOrgao><tpAmb>" + sAmb +
                                "</tpAmb><CNPJ>" + sCnpj + "</CNPJ><chNFe>" + sChave + "</chNFe><dhEvento>" + DateTime.Now.ToString("yyyy-MM-ddTHH:mm:sszzz") +
                                "</dhEvento><tpEvento>210210</tpEvento><nSeqEvento>1</nSeqEvento><verEvento>1.00</verEvento><detEvento versao=\"1.00\"><descEvento>Ciencia da Operacao</descEvento></detEvento></infEvento></evento></envEvento>";
                            var oResp = (XmlElement)oEvento.nfeRecepcaoEvento(Assinatura.AssinarDocumento(sEnv, sId, "infEvento", oCert).DocumentElement);
                            // The last cStat is taken because the batch status comes before the
                            // event's own status in the reply.
                            string sStat = oResp.GetElementsByTagName("cStat", NFe)[oResp.GetElementsByTagName("cStat", NFe).Count - 1].InnerText;
                            // Only 135 (registered) or 573 (duplicate event, already confirmed)
                            // allow the download; any other status is printed and the key is
                            // skipped.
                            if (sStat != "135" && sStat != "573") { Console.WriteLine(sChave + ": evento " + sStat); continue; }
                            // A status outside 137/138 here throws and ends the whole run, while
                            // the files already saved stay on disk.
                            XmlElement oNota = Distribuir(oDist, sPedido + "<consChNFe><chNFe>" + sChave + "</chNFe></consChNFe></distDFeInt>");
                            foreach (XmlElement oProc in oNota.GetElementsByTagName("docZip", NFe))
                                if (oProc.GetAttribute("schema").StartsWith("procNFe")) { Gravar(Path.Combine(sPasta, sChave + "-nfeProc.xml"), Abrir(oProc)); iGravados++; }
                        }
                        else if (oDoc.GetAttribute("schema").StartsWith("procNFe"))
                        {
                            // A full NF-e delivered in the batch is saved directly and overwrites
                            // any file with the same key.
                            Gravar(Path.Combine(sPasta, sChave + "-nfeProc.xml"), Abrir(oDoc));
                            iGravados++;
                        }
                    }
                } while (string.CompareOrdinal(sUltNSU, sMaxNSU) < 0);
                Console.WriteLine(iGravados + " NF-e gravada(s) em " + sPasta);
                return 0;
            }
            catch (Exception ex)
            {
                // Missing arguments, a missing file, no certificate or a SEFAZ rejection all end
                // here with exit code 1.
                Console.Error.WriteLine(ex.Message);
                return 1;
            }
        }

        static XmlElement Distribuir(wsNFeDistDFeInteresse.NFeDistribuicaoDFe oDist, string sPedido)
        {
            var oDoc = new XmlDocument();
            oDoc.LoadXml(sPedido);
            // The request text is parsed so that its root element can be sent as the SOAP payload.
            var oRet = (XmlElement)oDist.nfeDistDFeInteresse(oDoc.DocumentElement);
            string sStat = Texto(oRet, "cStat");
            if (sStat != "137" && sStat != "138") throw new Exception("SEFAZ: " + sStat + " " + Texto(oRet, "xMotivo"));
            return oRet;
        }

        static string Abrir(XmlElement oDoc)
        {
            // docZip holds Base64 of gzip data; the bytes are decoded, decompressed and read as
            // UTF-8 text.
            using (var oZip = new GZipStream(new MemoryStream(Convert.FromBase64String(oDoc.InnerText)), CompressionMode.Decompress))
            using (var oLer = new StreamReader(oZip, Encoding.UTF8))
                return oLer.ReadToEnd();
        }

        /// <summary>
        /// The file is written as UTF-8 without a byte-order mark.
        /// </summary>
        static void Gravar(string sArquivo, string sXml) => File.WriteAllText(sArquivo, sXml, new UTF8Encoding(false));

        static string Texto(XmlElement oElem, string sNome)
        {
            // Searches at any depth but only in the NF-e namespace, and returns the first match or
            // "".
            XmlNodeList oLista = oElem.GetElementsByTagName(sNome, NFe);
            return oLista.Count > 0 ? oLista[0].InnerText : "";
        }

        static string Servidor(string sUrl)
        {
            string sServidor = Environment.GetEnvironmentVariable("WSSEFAZ_SERVIDOR");
            return string.IsNullOrEmpty(sServidor) ? sUrl : sServidor.TrimEnd('/') + new Uri(sUrl).PathAndQuery;
        }
    }
}
