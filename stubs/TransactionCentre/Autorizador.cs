// Stand-in for the Transaction Centre PBM client that 069 Transaction talks to through files: it writes
// the operators' file (TcTb_opr.txt, the fixed layout FormPortador reads: name 20, code 8, then the
// complements' and product's blank types) in its install folder, watches the request folder for the
// terminal's request (<terminal, 7 digits>.001, "TTT-NNN = value" lines as Transaction.GravaPre writes
// them) and answers it with a file of the same name in the response folder, in the lines
// Transaction.LerRetorno reads (009-000 the status, 030-000 the reason, products 902..919).
// It holds operators, cards and covered products (commands below, from a data file and its console);
// "autoriza <card> <EAN>:<qty> ..." is the pre-authorisation made at the administrator, which gives an
// NSU. Answered: the pre-authorisation's recovery (0100/800500, by card or NSU: its items with their
// discount), its effecting at the sale (0200/800300: the items within what was authorised, each at its net
// price and what the customer pays of it, the rest the programme's; an authorisation number and a receipt),
// the confirmation (0202) and the annulment (0420) of an NSU. A card it doesn't know is refused with its reason.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;

namespace TransactionCentre
{
    public sealed class Autorizador : IDisposable
    {
        public sealed class Item { public string Ean; public int Qtd; }

        public sealed class Autorizacao
        {
            public string Nsu, Cartao, Numero, Cupom;
            public bool Recuperada, Efetivada, Confirmada, Anulada;
            public List<Item> Itens = new List<Item>();
        }

        private sealed class Produto { public decimal Preco, Desconto, Subsidio; }

        private readonly string sInstalacao, sEnvio, sResposta;
        private readonly Dictionary<string, string> dOperadoras = new Dictionary<string, string>();
        private readonly Dictionary<string, string> dCartoes = new Dictionary<string, string>();
        private readonly Dictionary<string, Produto> dProdutos = new Dictionary<string, Produto>();
        private readonly Dictionary<string, long> dVistos = new Dictionary<string, long>();
        private readonly Thread oThread;
        private volatile bool bParar;
        private int iNsu, iNumero;

        /// <summary>Pre-authorisations made, by NSU.</summary>
        public readonly Dictionary<string, Autorizacao> Autorizacoes = new Dictionary<string, Autorizacao>();

        public Autorizador(string sPastaInstalacao, string sPastaEnvio, string sPastaResposta, IEnumerable<string> aDados)
        {
            sInstalacao = sPastaInstalacao; sEnvio = sPastaEnvio; sResposta = sPastaResposta;
            Directory.CreateDirectory(sInstalacao);
            Directory.CreateDirectory(sEnvio);
            Directory.CreateDirectory(sResposta);
            foreach (string s in aDados) Console.WriteLine(Comando(s));
            oThread = new Thread(Vigiar) { IsBackground = true };
            oThread.Start();
        }

        /// <summary>
        /// operadora &lt;code&gt; &lt;name&gt; | cartao &lt;number&gt; &lt;name&gt; |
        /// produto &lt;EAN&gt; &lt;price&gt; &lt;discount %&gt; [&lt;programme's part of the net price&gt;] | autoriza &lt;card&gt; &lt;EAN&gt;:&lt;quantity&gt; ...
        /// </summary>
        public string Comando(string sLinha)
        {
            string[] a = sLinha.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (a.Length == 0 || a[0].StartsWith("#")) return "";
            lock (Autorizacoes)
                switch (a[0].ToLowerInvariant())
                {
                    case "operadora":
                        dOperadoras[a[1]] = string.Join(" ", a.Skip(2));
                        File.WriteAllLines(Path.Combine(sInstalacao, "TcTb_opr.txt"),
                            dOperadoras.Select(o => o.Value.PadRight(20).Substring(0, 20) + o.Key.PadRight(8).Substring(0, 8) + new string(' ', 77)));
                        return "operadora " + a[1];
                    case "cartao":
                        dCartoes[a[1]] = string.Join(" ", a.Skip(2));
                        return "cartao " + a[1];
                    case "produto":
                        dProdutos[a[1]] = new Produto { Preco = Valor(a[2]), Desconto = Valor(a[3]), Subsidio = a.Length > 4 ? Valor(a[4]) : 0 };
                        return "produto " + a[1];
                    case "autoriza":
                        if (!dCartoes.ContainsKey(a[1])) return "recusada: CARTAO NAO CADASTRADO";
                        var oAut = new Autorizacao { Nsu = (++iNsu + 500000).ToString(), Cartao = a[1] };
                        foreach (string s in a.Skip(2))
                        {
                            string[] p = s.Split(':');
                            if (!dProdutos.ContainsKey(p[0])) return "recusada: PRODUTO NAO COBERTO " + p[0];
                            oAut.Itens.Add(new Item { Ean = p[0], Qtd = int.Parse(p[1]) });
                        }
                        Autorizacoes[oAut.Nsu] = oAut;
                        return "nsu " + oAut.Nsu;
                }
            return "comando desconhecido: " + a[0];
        }

        private static decimal Valor(string s) { return decimal.Parse(s, CultureInfo.InvariantCulture); }

        private static string Centavos(decimal d) { return ((long)Math.Round(d * 100)).ToString("D7"); }

        private void Vigiar()
        {
            while (!bParar)
            {
                foreach (string sArquivo in Directory.GetFiles(sEnvio, "*.001"))
                {
                    // Read once its size stays the same for a round, so a file being written isn't taken.
                    long lTam = new FileInfo(sArquivo).Length, lVisto;
                    if (!dVistos.TryGetValue(sArquivo, out lVisto) || lVisto != lTam) { dVistos[sArquivo] = lTam; continue; }
                    dVistos.Remove(sArquivo);
                    var dPedido = new Dictionary<string, string>();
                    try
                    {
                        foreach (string s in File.ReadAllLines(sArquivo, Encoding.ASCII))
                            if (s.Length > 10 && s.Substring(7, 3) == " = ") dPedido[s.Substring(0, 7)] = s.Substring(10).Trim();
                        File.Delete(sArquivo);
                    }
                    catch (IOException) { continue; }
                    List<string> lResposta;
                    lock (Autorizacoes) lResposta = Responder(dPedido);
                    Gravar(Path.GetFileName(sArquivo), lResposta);
                }
                Thread.Sleep(50);
            }
        }

        private static string Tag(Dictionary<string, string> d, string sTag) { string s; return d.TryGetValue(sTag, out s) ? s : ""; }

        private static List<string> Recusa(string sCodigo, string sMotivo)
        {
            return new List<string> { "009-000 = " + sCodigo, "030-000 = " + sMotivo };
        }

        private List<string> Responder(Dictionary<string, string> d)
        {
            string sMsg = Tag(d, "000-000"), sNsu = Tag(d, "012-000"), sCartao = Tag(d, "953-000");
            var l = new List<string> { "000-000 = " + (sMsg == "0420" ? "0430" : (int.Parse(sMsg) + 10).ToString("D4")) };
            foreach (string s in new[] { "001-000", "002-000", "040-000", "941-000", "942-000" })
                if (d.ContainsKey(s)) l.Add(s + " = " + d[s]);
            if (!dOperadoras.ContainsValue(Tag(d, "040-000"))) return l.Concat(Recusa("51", "OPERADORA NAO CADASTRADA")).ToList();
            Autorizacao oAut = null;
            if (sNsu != "") Autorizacoes.TryGetValue(sNsu, out oAut);
            else if (!dCartoes.ContainsKey(sCartao)) return l.Concat(Recusa("50", "CARTAO NAO CADASTRADO")).ToList();
            else oAut = Autorizacoes.Values.LastOrDefault(a => a.Cartao == sCartao && !a.Efetivada && !a.Anulada);
            if (oAut == null) return l.Concat(Recusa("22", "PRE-AUTORIZACAO NAO ENCONTRADA")).ToList();
            if (oAut.Anulada) return l.Concat(Recusa("52", "TRANSACAO ANULADA")).ToList();
            l.Add("012-000 = " + oAut.Nsu);
            l.Add("953-000 = " + oAut.Cartao);
            switch (sMsg + Tag(d, "011-000"))
            {
                case "0100800500":
                    if (oAut.Efetivada) return l.Concat(Recusa("53", "PRE-AUTORIZACAO JA UTILIZADA")).ToList();
                    oAut.Recuperada = true;
                    l.Add("009-000 = 00");
                    l.Add("900-000 = 0");
                    l.Add("901-000 = " + oAut.Itens.Count);
                    for (int i = 0; i < oAut.Itens.Count; i++)
                    {
                        string n = i.ToString("D3");
                        l.Add("902-" + n + " = " + oAut.Itens[i].Ean);
                        l.Add("905-" + n + " = " + oAut.Itens[i].Qtd);
                        l.Add("909-" + n + " = " + ((long)Math.Round(dProdutos[oAut.Itens[i].Ean].Desconto * 100)).ToString("D4"));
                        l.Add("919-" + n + " = 00");
                    }
                    return l;
                case "0200800300":
                    if (!oAut.Recuperada || oAut.Efetivada) return l.Concat(Recusa("53", "PRE-AUTORIZACAO NAO DISPONIVEL")).ToList();
                    var lItens = new List<string>();
                    bool bRecusa = false;
                    for (int i = 0; d.ContainsKey("902-" + i.ToString("D3")); i++)
                    {
                        string n = i.ToString("D3"), sEan = d["902-" + n];
                        Item oItem = oAut.Itens.FirstOrDefault(x => x.Ean == sEan);
                        int iQtd;
                        int.TryParse(Tag(d, "905-" + n), out iQtd);
                        lItens.Add("902-" + n + " = " + sEan);
                        if (oItem == null || iQtd <= 0 || iQtd > oItem.Qtd) { lItens.Add("919-" + n + " = 50"); bRecusa = true; continue; }
                        Produto p = dProdutos[sEan];
                        lItens.Add("905-" + n + " = " + iQtd);
                        decimal dLiquido = p.Preco - Math.Round(p.Preco * p.Desconto / 100, 2);
                        lItens.Add("911-" + n + " = " + Centavos(dLiquido));
                        lItens.Add("912-" + n + " = " + Centavos(dLiquido - p.Subsidio));
                        lItens.Add("919-" + n + " = 00");
                    }
                    if (bRecusa || lItens.Count == 0) return l.Concat(new[] { "009-000 = 50" }).Concat(lItens).ToList();
                    oAut.Efetivada = true;
                    oAut.Numero = (++iNumero + 7000000).ToString();
                    oAut.Cupom = Tag(d, "002-000");
                    l.Add("009-000 = 00");
                    l.Add("013-000 = " + oAut.Numero);
                    l.Add("029-000 = TRANSACTION CENTRE - " + Tag(d, "040-000"));
                    l.Add("029-001 = CARTAO: " + oAut.Cartao + " " + dCartoes[oAut.Cartao]);
                    l.Add("029-002 = AUTORIZACAO: " + oAut.Numero + " NSU: " + oAut.Nsu);
                    l.Add("029-003 = CUPOM: " + oAut.Cupom);
                    return l.Concat(lItens).ToList();
                case "0202800300":
                    if (!oAut.Efetivada) return l.Concat(Recusa("53", "TRANSACAO NAO EFETIVADA")).ToList();
                    oAut.Confirmada = true;
                    l.Add("009-000 = 00");
                    l.Add("013-000 = " + oAut.Numero);
                    return l;
                case "0420800300":
                    if (oAut.Confirmada) return l.Concat(Recusa("53", "TRANSACAO JA CONFIRMADA")).ToList();
                    oAut.Anulada = true;
                    l.Add("009-000 = 00");
                    return l;
            }
            return l.Concat(Recusa("99", "MENSAGEM NAO SUPORTADA")).ToList();
        }

        /// <summary>Written beside and then moved in, so the program never reads half a file.</summary>
        private void Gravar(string sNome, List<string> lLinhas)
        {
            string sTemp = Path.Combine(sResposta, "~" + sNome);
            File.WriteAllText(sTemp, string.Join("\r\n", lLinhas) + "\r\n", Encoding.ASCII);
            string sDestino = Path.Combine(sResposta, sNome);
            if (File.Exists(sDestino)) File.Delete(sDestino);
            File.Move(sTemp, sDestino);
        }

        public void Dispose()
        {
            bParar = true;
            oThread.Join(2000);
        }

        /// <summary>TransactionCentre.exe install-folder request-folder response-folder [data file]; then one command a line until an empty one.</summary>
        public static void Main(string[] aArgs)
        {
            using (var o = new Autorizador(aArgs[0], aArgs[1], aArgs[2], aArgs.Length > 3 ? File.ReadAllLines(aArgs[3]) : new string[0]))
            {
                Console.WriteLine("watching " + aArgs[1]);
                string sLinha;
                while (!string.IsNullOrEmpty(sLinha = Console.ReadLine())) Console.WriteLine(o.Comando(sLinha));
            }
        }
    }
}
