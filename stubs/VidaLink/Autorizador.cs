// Stand-in for the VidaLink exchange program (PBM "4") that 069 FormVidaLink and VidaLink talk to
// through two folders: it watches the request folder (VIDALINK ENVIO) for a terminal's file TRM.nnn
// and writes its answer under the same name in the response folder (VIDALINK RESPOSTA), in the
// fixed-width layout that FormVidaLink and VidaLink.Confirma write and VidaLink.PreencheDados*
// read. It holds the pre-authorisations the programme issued, from a data file of lines
// "number;card;beneficiary;product code;quantity;maximum price;discount %": a query (12) of a known
// number answers the card, the beneficiary and its items at the programme's price; a sale (13) of a
// queried number with its items confirms it and answers the receipt; an unknown number, or an item it
// didn't authorise, is refused with the programme's message. Confirmed sales are recorded.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace VidaLinkArquivo
{
    public sealed class Autorizador : IDisposable
    {
        private sealed class Item { public string sCartao, sNome, sProduto; public int iQtd; public decimal dPmc, dPreco, dDesconto; }

        private static readonly Encoding oTexto = Encoding.GetEncoding("ISO-8859-1");
        private readonly string sEnvio, sResposta;
        private readonly Dictionary<long, List<Item>> dAutorizacoes = new Dictionary<long, List<Item>>();
        private readonly HashSet<long> hConsultadas = new HashSet<long>();
        private readonly Thread oThread;
        private volatile bool bParar;
        private int iNsu;

        /// <summary>Sales confirmed, as "authorisation;receipt number;transaction", in arrival order.</summary>
        public readonly List<string> Confirmadas = new List<string>();

        public Autorizador(string sPastaEnvio, string sPastaResposta, string sDados)
        {
            sEnvio = sPastaEnvio; sResposta = sPastaResposta;
            foreach (string sLinha in File.ReadAllLines(sDados).Where(s => s.Trim() != "" && !s.StartsWith("#")))
            {
                string[] a = sLinha.Split(';');
                long lNumero = long.Parse(a[0]);
                if (!dAutorizacoes.ContainsKey(lNumero)) dAutorizacoes[lNumero] = new List<Item>();
                decimal dPmc = decimal.Parse(a[5], CultureInfo.InvariantCulture), dDesconto = decimal.Parse(a[6], CultureInfo.InvariantCulture);
                dAutorizacoes[lNumero].Add(new Item { sCartao = a[1], sNome = a[2], sProduto = a[3], iQtd = int.Parse(a[4]), dPmc = dPmc,
                    dDesconto = dDesconto, dPreco = Math.Round(dPmc * (100 - dDesconto) / 100, 2) });
            }
            Directory.CreateDirectory(sEnvio);
            Directory.CreateDirectory(sResposta);
            oThread = new Thread(Vigiar) { IsBackground = true };
            oThread.Start();
        }

        private void Vigiar()
        {
            while (!bParar)
            {
                foreach (string sArquivo in Directory.GetFiles(sEnvio, "TRM.*"))
                {
                    // The program writes the request with WriteLine: it is whole once it ends in a line break.
                    string sPedido;
                    try { sPedido = File.ReadAllText(sArquivo, oTexto); if (!sPedido.EndsWith("\n")) continue; File.Delete(sArquivo); }
                    catch (IOException) { continue; }
                    Gravar(Path.GetFileName(sArquivo), Responder(sPedido.Replace("\r", "").TrimEnd('\n').Split('\n')));
                }
                Thread.Sleep(100);
            }
        }

        private static string Campo(string s, int i, int n) { return s.Length >= i + n ? s.Substring(i, n) : s.Length > i ? s.Substring(i) : ""; }

        private static string Recusa(string sCabecalho, string sMotivo) { return sCabecalho + "NO" + sMotivo.PadRight(40); }

        private string Responder(string[] aLinhas)
        {
            string sCab = aLinhas[0], sSeqFuncao = sCab.Substring(0, 6), sFuncao = sCab.Substring(4, 2);
            long lNumero;
            List<Item> lItens;
            if (sFuncao == "12")
            {
                long.TryParse(Campo(sCab, 6, 12), out lNumero);
                lock (hConsultadas)
                {
                    if (!dAutorizacoes.TryGetValue(lNumero, out lItens)) return Recusa(sSeqFuncao, "AUTORIZACAO NAO ENCONTRADA");
                    hConsultadas.Add(lNumero);
                    Item o1 = lItens[0];
                    var sb = new StringBuilder(sSeqFuncao + "OK" + "AUTORIZACAO VALIDA".PadRight(40) + lNumero.ToString("D12") + new string(' ', 14 + 8) +
                                               o1.sCartao.PadRight(30) + o1.sNome.PadRight(40).Substring(0, 40) + "1");
                    foreach (Item o in lItens)
                        sb.Append("\r\n" + o.sProduto.PadRight(13) + o.iQtd.ToString("D2") + Centavos(o.dPmc) + Centavos(o.dPreco) + Centavos(o.dPreco) +
                                  "0000000" + "0000000" + "0000000" + ((long)(o.dDesconto * 100)).ToString("D5") + "00000");
                    return sb.ToString();
                }
            }
            if (sFuncao != "13") return Recusa(sSeqFuncao, "FUNCAO NAO SUPORTADA");
            string sCupom = Campo(sCab, 10, 6), sNsu;
            long.TryParse(Campo(sCab, 16, 12), out lNumero);
            lock (hConsultadas)
            {
                if (!dAutorizacoes.TryGetValue(lNumero, out lItens) || !hConsultadas.Contains(lNumero)) return Recusa(sSeqFuncao, "AUTORIZACAO NAO ENCONTRADA");
                foreach (string sItem in aLinhas.Skip(1).Where(s => s.Trim() != ""))
                {
                    int iQtd;
                    Item o = lItens.FirstOrDefault(i => i.sProduto == Campo(sItem, 0, 13).Trim());
                    if (o == null || !int.TryParse(Campo(sItem, 13, 2), out iQtd) || iQtd > o.iQtd) return Recusa(sSeqFuncao, "PRODUTO NAO AUTORIZADO " + Campo(sItem, 0, 13).Trim());
                }
                hConsultadas.Remove(lNumero);
                sNsu = (++iNsu).ToString("D7");
                string sRegistro = lNumero + ";" + sCupom + ";" + sNsu;
                lock (Confirmadas) Confirmadas.Add(sRegistro);
                Console.WriteLine("confirmed " + sRegistro);
                return sSeqFuncao + "OK" + "VENDA CONFIRMADA".PadRight(40) + sNsu + lNumero.ToString("D12") + "\r\n" +
                       string.Join("@", new[] { "VIDALINK", "AUTORIZACAO: " + lNumero, "BENEFICIARIO: " + lItens[0].sNome, "CARTAO: " + lItens[0].sCartao,
                                                 "CUPOM: " + sCupom, "NSU: " + sNsu, "" });
            }
        }

        private static string Centavos(decimal d) { return ((long)Math.Round(d * 100)).ToString("D7"); }

        /// <summary>Written beside and then moved in, so the program never reads half a file.</summary>
        private void Gravar(string sNome, string sTexto)
        {
            string sTemp = Path.Combine(sResposta, "~" + sNome), sDestino = Path.Combine(sResposta, sNome);
            File.WriteAllText(sTemp, sTexto + "\r\n", oTexto);
            if (File.Exists(sDestino)) File.Delete(sDestino);
            File.Move(sTemp, sDestino);
        }

        public void Dispose()
        {
            bParar = true;
            oThread.Join(2000);
        }

        /// <summary>VidaLink.exe request-folder response-folder data-file; runs until Enter.</summary>
        public static void Main(string[] aArgs)
        {
            using (new Autorizador(aArgs[0], aArgs[1], aArgs[2]))
            {
                Console.WriteLine("watching " + aArgs[0]);
                Console.ReadLine();
            }
        }
    }
}
