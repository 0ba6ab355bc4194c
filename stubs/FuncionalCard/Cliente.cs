// Stand-in for the Funcional Card client: the card's transactions are made on it, not by the program,
// which only reads the client's file of the day (IFddMMyy.TXT in its RESPOSTA folder) for the
// authorisation number the operator types (069 FuncionalCard.LerArquivoRetorno). It holds cards and
// covered products (commands below, from a data file and its console); "autoriza <card>
// <product>:<qty> ..." appends one line for the transaction in the layout the program reads:
// terminal (8), NSU (6), a blank, authorisation (9), date ddMMyyyy, time HHmmss, processing code (6),
// amount to pay in cents (12), status (2: 00 approved), card (20), item count (1), at least three item
// slots of EAN (13), quantity (4) and the unit price to pay in cents (12), 25 blanks, then the part
// charged to the card and the part paid in cash (12 each, cents), the holder's name (24) and the
// card's balance left (12). A card it doesn't know, or a product it doesn't cover, gets a line with
// status 14, which the program passes over ("Autorização Não Localizada !").
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace FuncionalCard
{
    public sealed class Cliente
    {
        private sealed class Cartao { public string Nome; public decimal Saldo; }

        private static readonly Encoding oLatin = Encoding.GetEncoding("ISO-8859-1");
        private readonly string sPasta;
        private readonly Dictionary<string, Cartao> dCartoes = new Dictionary<string, Cartao>();
        private readonly Dictionary<string, decimal> dProdutos = new Dictionary<string, decimal>();
        private int iNumero;

        /// <summary>The lines written, in order.</summary>
        public readonly List<string> Transacoes = new List<string>();

        public Cliente(string sPastaResposta, IEnumerable<string> aDados)
        {
            sPasta = sPastaResposta;
            Directory.CreateDirectory(sPasta);
            foreach (string s in aDados) Console.WriteLine(Comando(s));
        }

        /// <summary>The day's file, as the program names it from its billing date.</summary>
        public string Arquivo(DateTime dDia) { return Path.Combine(sPasta, "IF" + dDia.ToString("ddMMyy") + ".TXT"); }

        /// <summary>
        /// cartao &lt;number&gt; &lt;balance&gt; &lt;name&gt; | produto &lt;EAN&gt; &lt;unit price to pay&gt; |
        /// autoriza &lt;card&gt; &lt;EAN&gt;:&lt;quantity&gt; ... (up to 9 items)
        /// </summary>
        public string Comando(string sLinha)
        {
            string[] a = sLinha.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (a.Length == 0 || a[0].StartsWith("#")) return "";
            lock (Transacoes)
                switch (a[0].ToLowerInvariant())
                {
                    case "cartao":
                        dCartoes[a[1]] = new Cartao { Saldo = Valor(a[2]), Nome = string.Join(" ", a.Skip(3)) };
                        return "cartao " + a[1];
                    case "produto":
                        dProdutos[a[1]] = Valor(a[2]);
                        return "produto " + a[1];
                    case "autoriza":
                        return Autoriza(a[1], a.Skip(2).Select(s => s.Split(':')).ToList());
                }
            return "comando desconhecido: " + a[0];
        }

        private static decimal Valor(string s) { return decimal.Parse(s, CultureInfo.InvariantCulture); }

        private static string Centavos(decimal d) { return ((long)Math.Round(d * 100)).ToString("D12"); }

        private string Autoriza(string sCartao, List<string[]> lItens)
        {
            string sNumero = (++iNumero + 200000).ToString(), sRecusa = null;
            Cartao c;
            if (!dCartoes.TryGetValue(sCartao, out c)) sRecusa = "CARTAO NAO CADASTRADO";
            else if (lItens.Count == 0 || lItens.Count > 9 || lItens.Any(i => !dProdutos.ContainsKey(i[0]) || int.Parse(i[1]) <= 0)) sRecusa = "PRODUTO NAO COBERTO";
            decimal dTotal = sRecusa != null ? 0 : lItens.Sum(i => dProdutos[i[0]] * int.Parse(i[1]));
            decimal dCartao = sRecusa != null ? 0 : Math.Min(c.Saldo, dTotal);
            if (sRecusa == null) c.Saldo -= dCartao;
            DateTime dAgora = DateTime.Now;
            var sb = new StringBuilder();
            sb.Append("FUNC0001").Append(iNumero.ToString("D6")).Append(' ').Append(sNumero.PadLeft(9, '0'))
              .Append(dAgora.ToString("ddMMyyyyHHmmss")).Append("003000").Append(Centavos(dTotal)).Append(sRecusa == null ? "00" : "14")
              .Append(sCartao.PadRight(20).Substring(0, 20)).Append(sRecusa == null ? lItens.Count : 0);
            for (int i = 0; i < Math.Max(3, sRecusa == null ? lItens.Count : 0); i++)
                sb.Append(sRecusa == null && i < lItens.Count
                    ? lItens[i][0].PadRight(13) + int.Parse(lItens[i][1]).ToString("D4") + Centavos(dProdutos[lItens[i][0]])
                    : new string(' ', 13) + "0000" + Centavos(0));
            sb.Append(' ', 25).Append(Centavos(dCartao)).Append(Centavos(dTotal - dCartao))
              .Append((c == null ? "" : c.Nome).PadRight(24).Substring(0, 24)).Append(Centavos(c == null ? 0 : c.Saldo));
            Transacoes.Add(sb.ToString());
            File.AppendAllText(Arquivo(dAgora), sb + "\r\n", oLatin);
            return "autorizacao " + sNumero + (sRecusa == null ? "" : " recusada: " + sRecusa);
        }

        /// <summary>FuncionalCard.exe response-folder [data file]; then one command a line until an empty one.</summary>
        public static void Main(string[] aArgs)
        {
            var o = new Cliente(aArgs[0], aArgs.Length > 1 ? File.ReadAllLines(aArgs[1]) : new string[0]);
            Console.WriteLine("writing " + o.Arquivo(DateTime.Today));
            string sLinha;
            while (!string.IsNullOrEmpty(sLinha = Console.ReadLine())) Console.WriteLine(o.Comando(sLinha));
        }
    }
}
