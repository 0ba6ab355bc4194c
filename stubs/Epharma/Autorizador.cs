// Stand-in for the Epharma PBM client that 069 Epharma talks to through files: it watches the send
// folder for the terminal's request (TRM.<terminal>) and answers it with a file of the same name in
// the response folder, in the fixed layout that Epharma.SolicitacaoEpharma writes and
// Epharma.LerArquivoRetorno reads: first line sequence (4), function (2), status OK or ER (2), a
// message of 40 and the function's fields from column 48, then the function's lines.
// It holds cards, convenios and covered products (commands below, from a data file and its console),
// and issues pre-authorisations for a card: "autoriza <card> <product>:<qty> ..." gives a number, also
// to a refused one (a card it doesn't know), whose consultation answers with the refusal.
// Answered: consultation (04) of an authorisation with its items, sale (03) of a consulted one with
// the items authorised (transaction number, NSU and receipt), balance (70), closing and
// initialisation (10 20 / 10 23, the convenio table) and activity test (97).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace Epharma
{
    public sealed class Autorizador : IDisposable
    {
        public sealed class Item { public string Ean; public int Qtd; }

        public sealed class Autorizacao
        {
            public string Numero, Cartao, Recusa, Nsu, Transacao, Cupom;
            public bool Consultada, Vendida, Cancelada;
            public List<Item> Itens = new List<Item>();
        }

        private sealed class Cartao { public string Nome; public decimal Saldo; }
        private sealed class Produto { public decimal Pmc, Preco, Repasse; }

        private static readonly Encoding oLatin = Encoding.GetEncoding("ISO-8859-1");
        private readonly string sEnvio, sResposta;
        private readonly Dictionary<string, Cartao> dCartoes = new Dictionary<string, Cartao>();
        private readonly Dictionary<string, Produto> dProdutos = new Dictionary<string, Produto>();
        private readonly List<string[]> lConvenios = new List<string[]>();
        private readonly Dictionary<string, long> dVistos = new Dictionary<string, long>();
        private readonly Thread oThread;
        private volatile bool bParar;
        private int iNumero, iNsu, iVenda;

        /// <summary>Authorisations issued, by number.</summary>
        public readonly Dictionary<string, Autorizacao> Autorizacoes = new Dictionary<string, Autorizacao>();

        public Autorizador(string sPastaEnvio, string sPastaResposta, IEnumerable<string> aDados)
        {
            sEnvio = sPastaEnvio; sResposta = sPastaResposta;
            Directory.CreateDirectory(sEnvio);
            Directory.CreateDirectory(sResposta);
            foreach (string s in aDados) Console.WriteLine(Comando(s));
            oThread = new Thread(Vigiar) { IsBackground = true };
            oThread.Start();
        }

        /// <summary>
        /// cartao &lt;number&gt; &lt;balance&gt; &lt;name&gt; | convenio &lt;code&gt; &lt;name&gt; |
        /// produto &lt;EAN&gt; &lt;maximum price&gt; &lt;price to the beneficiary&gt; &lt;repasse&gt; |
        /// autoriza &lt;card&gt; &lt;EAN&gt;:&lt;quantity&gt; ... | cancela &lt;authorisation&gt;
        /// </summary>
        public string Comando(string sLinha)
        {
            string[] a = sLinha.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (a.Length == 0 || a[0].StartsWith("#")) return "";
            lock (Autorizacoes)
                switch (a[0].ToLowerInvariant())
                {
                    case "cartao":
                        dCartoes[a[1]] = new Cartao { Saldo = Valor(a[2]), Nome = string.Join(" ", a.Skip(3)) };
                        return "cartao " + a[1];
                    case "convenio":
                        lConvenios.Add(new[] { a[1], string.Join(" ", a.Skip(2)) });
                        return "convenio " + a[1];
                    case "produto":
                        dProdutos[a[1]] = new Produto { Pmc = Valor(a[2]), Preco = Valor(a[3]), Repasse = Valor(a[4]) };
                        return "produto " + a[1];
                    case "autoriza":
                        var oAut = new Autorizacao { Numero = (++iNumero + 100000).ToString(), Cartao = a[1] };
                        foreach (string s in a.Skip(2))
                        {
                            string[] p = s.Split(':');
                            oAut.Itens.Add(new Item { Ean = p[0], Qtd = int.Parse(p[1]) });
                        }
                        if (!dCartoes.ContainsKey(oAut.Cartao)) oAut.Recusa = "CARTAO NAO CADASTRADO";
                        else if (oAut.Itens.Count == 0 || oAut.Itens.Any(i => !dProdutos.ContainsKey(i.Ean) || i.Qtd <= 0 || i.Qtd > 99))
                            oAut.Recusa = "PRODUTO NAO COBERTO";
                        Autorizacoes[oAut.Numero] = oAut;
                        return "autorizacao " + oAut.Numero + (oAut.Recusa == null ? "" : " recusada: " + oAut.Recusa);
                    case "cancela":
                        Autorizacao oCanc;
                        if (!Autorizacoes.TryGetValue(a[1], out oCanc) || oCanc.Recusa != null || oCanc.Vendida) return "nao cancelada " + a[1];
                        oCanc.Cancelada = true;
                        return "cancelada " + a[1];
                }
            return "comando desconhecido: " + a[0];
        }

        private static decimal Valor(string s) { return decimal.Parse(s, CultureInfo.InvariantCulture); }

        private static string Centavos(decimal d, int iTam) { return ((long)Math.Round(d * 100)).ToString("D" + iTam); }

        private void Vigiar()
        {
            while (!bParar)
            {
                foreach (string sArquivo in Directory.GetFiles(sEnvio, "TRM.*"))
                {
                    // The program copies the request in: it is read once its size stays the same for a round.
                    long lTam = new FileInfo(sArquivo).Length, lVisto;
                    if (!dVistos.TryGetValue(sArquivo, out lVisto) || lVisto != lTam) { dVistos[sArquivo] = lTam; continue; }
                    dVistos.Remove(sArquivo);
                    string[] aPedido;
                    try { aPedido = File.ReadAllLines(sArquivo, oLatin); File.Delete(sArquivo); }
                    catch (IOException) { continue; }
                    if (aPedido.Length == 0 || aPedido[0].Length < 6) continue;
                    string[] aResposta;
                    lock (Autorizacoes) aResposta = Responder(aPedido);
                    Gravar(Path.GetFileName(sArquivo), aResposta);
                }
                Thread.Sleep(50);
            }
        }

        private static string Linha(string sPedido, string sFuncao, string sMsg, string sCampos)
        {
            return sPedido.Substring(0, 4) + sFuncao + (sCampos == null ? "ER" : "OK") + sMsg.PadRight(40).Substring(0, 40) + (sCampos ?? "");
        }

        private string[] Responder(string[] aPedido)
        {
            string s = aPedido[0], sFuncao = s.Substring(4, 2);
            Autorizacao oAut;
            switch (sFuncao)
            {
                case "04":
                    if (!Autorizacoes.TryGetValue(Campo(s, 6, 12).TrimStart('0'), out oAut)) return new[] { Linha(s, sFuncao, "AUTORIZACAO NAO ENCONTRADA", null) };
                    if (oAut.Recusa != null) return new[] { Linha(s, sFuncao, oAut.Recusa, null) };
                    if (oAut.Cancelada) return new[] { Linha(s, sFuncao, "AUTORIZACAO CANCELADA", null) };
                    if (oAut.Vendida) return new[] { Linha(s, sFuncao, "AUTORIZACAO JA UTILIZADA", null) };
                    oAut.Consultada = true;
                    if (oAut.Nsu == null) oAut.Nsu = (++iNsu).ToString("D12");
                    var l = new List<string> { Linha(s, sFuncao, "AUTORIZACAO " + oAut.Numero, oAut.Nsu) };
                    foreach (Item i in oAut.Itens)
                    {
                        Produto p = dProdutos[i.Ean];
                        l.Add(i.Ean.PadRight(13) + i.Qtd.ToString("D2") + Centavos(p.Pmc, 7) + Centavos(p.Preco, 7) + Centavos(p.Preco, 7) +
                              Centavos(p.Preco, 7) + Centavos(p.Repasse, 7) + "0" + "00" + "00000000");
                    }
                    return l.ToArray();
                case "03":
                    // Terminal (4), receipt number (6), authorisation (12), convenio type (1), then from
                    // version 7 the note type (1) and the NFC-e/CF-e key (44); the items follow.
                    string sNumero = Campo(s, 16, 12).TrimStart('0'), sChave = Campo(s, 30, 44).Trim();
                    if (!Autorizacoes.TryGetValue(sNumero, out oAut) || !oAut.Consultada || oAut.Recusa != null || oAut.Cancelada)
                        return new[] { Linha(s, sFuncao, "AUTORIZACAO NAO ENCONTRADA", null) };
                    if (oAut.Vendida) return new[] { Linha(s, sFuncao, "AUTORIZACAO JA UTILIZADA", null) };
                    foreach (string sItem in aPedido.Skip(1).Where(x => x.Trim().Length > 0))
                    {
                        Item i = oAut.Itens.FirstOrDefault(x => x.Ean == Campo(sItem, 0, 13).Trim());
                        int iQtd;
                        if (i == null || !int.TryParse(Campo(sItem, 13, 2), out iQtd) || iQtd > i.Qtd)
                            return new[] { Linha(s, sFuncao, "PRODUTO NAO AUTORIZADO " + Campo(sItem, 0, 13).Trim(), null) };
                    }
                    oAut.Vendida = true;
                    oAut.Cupom = sChave.Length > 0 ? sChave : Campo(s, 10, 6);
                    oAut.Transacao = (++iVenda).ToString("D7");
                    string sRecibo = "EPHARMA - COMPROVANTE@AUTORIZACAO: " + oAut.Numero + "@NSU: " + oAut.Nsu + "@CARTAO: " + oAut.Cartao +
                                     "@" + dCartoes[oAut.Cartao].Nome + "@CUPOM: " + oAut.Cupom;
                    return new[] { Linha(s, sFuncao, "VENDA CONFIRMADA", oAut.Transacao + oAut.Nsu), sRecibo };
                case "70":
                    Cartao c;
                    if (!dCartoes.TryGetValue(Campo(s, 6, 19).Trim(), out c)) return new[] { Linha(s, sFuncao, "CARTAO NAO CADASTRADO", null) };
                    return new[] { Linha(s, sFuncao, c.Nome, Centavos(c.Saldo, 7) + DateTime.Today.ToString("yyMMdd")) };
                case "10":
                    string sAdm = Campo(s, 6, 2);
                    if (sAdm == "20") return new[] { Linha(s, sFuncao, "FECHAMENTO REALIZADO", "") };
                    if (sAdm != "23") break;
                    return new[] { Linha(s, sFuncao, "INICIALIZACAO REALIZADA", "") }
                        .Concat(lConvenios.Select(v => "01" + v[0].PadLeft(12, '0') + v[1].PadRight(30).Substring(0, 30))).ToArray();
                case "97":
                    return new[] { Linha(s, sFuncao, "EPHARMA ATIVO", "") };
            }
            return new[] { Linha(s, sFuncao, "FUNCAO NAO SUPORTADA", null) };
        }

        private static string Campo(string s, int i, int iTam) { return s.PadRight(i + iTam).Substring(i, iTam); }

        /// <summary>Written beside and then moved in, so the program never reads half a file.</summary>
        private void Gravar(string sNome, string[] aLinhas)
        {
            string sTemp = Path.Combine(sResposta, "~" + sNome);
            File.WriteAllText(sTemp, string.Join("\r\n", aLinhas) + "\r\n", oLatin);
            string sDestino = Path.Combine(sResposta, sNome);
            if (File.Exists(sDestino)) File.Delete(sDestino);
            File.Move(sTemp, sDestino);
        }

        public void Dispose()
        {
            bParar = true;
            oThread.Join(2000);
        }

        /// <summary>Epharma.exe send-folder response-folder [data file]; then one command a line until an empty one.</summary>
        public static void Main(string[] aArgs)
        {
            using (var o = new Autorizador(aArgs[0], aArgs[1], aArgs.Length > 2 ? File.ReadAllLines(aArgs[2]) : new string[0]))
            {
                Console.WriteLine("watching " + aArgs[0]);
                string sLinha;
                while (!string.IsNullOrEmpty(sLinha = Console.ReadLine())) Console.WriteLine(o.Comando(sLinha));
            }
        }
    }
}
