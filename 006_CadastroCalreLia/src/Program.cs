/*
 * Produces the fiscal laudo for a product file. It reads the EnvioDados XML named by the first
 * argument, asks the Calrelia service about the same products, counts for each returned product
 * where its fiscal codes differ from the store's, and writes the counts and their percentages as
 * an HTML table beside the input. The static ObjLaudo properties carry the header, the note and,
 * once reflection copies them by name from Indicadores, the indicators into the page. A Simples
 * Nacional store must pick a bracket before anything is sent. Any failure prints its message to
 * standard error and gives exit code 1; success gives 0.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace CadastroCalreLia
{
    /// <summary>
    /// CadastroCalreLia.exe "&lt;Produto.xml&gt;" laudo, as 060 ClassRemota.LaudoCalrelia runs it: the products of the
    /// EnvioDados file go to the Calrelia service (MetodoConsultaProdutoXML, endpoint Calrelia.ConsultaProdutosSoap of
    /// this program's .config); what it gives back is compared with what the store sent, and the laudo is written
    /// beside the file as &lt;Produto.xml&gt;.html. A Simples Nacional store (CRT 1) first chooses its bracket.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// Used for the bracket rate and the indicator numbers, so 1234.5 with N2 reads "1.234,50".
        /// </summary>
        static readonly CultureInfo Br = new CultureInfo("pt-BR");

        [STAThread]
        static int Main(string[] args)
        {
            try
            {
                if (args.Length < 2 || args[1] != "laudo") throw new Exception("Uso: CadastroCalreLia \"<Produto.xml>\" laudo");
                if (!File.Exists(args[0])) throw new Exception("Arquivo não encontrado: " + args[0]);
                XElement oEnvio = XElement.Load(args[0]);
                XElement oCabec = oEnvio.Element("Cabecalho");
                ObjLaudo.CNPJ = (string)oCabec.Element("CNPJ");
                ObjLaudo.CRT = (string)oCabec.Element("CRT");
                ObjLaudo.DescCRT = ObjLaudo.CRT == "1" ? "Simples Nacional" : "Regime Normal";
                if (ObjLaudo.CRT == "1")
                {
                    Avisos.AvisoEnq = "Selecione o enquadramento";
                    using (var frm = new FrmEnquadramento())
                        if (frm.ShowDialog() != DialogResult.OK) throw new Exception("Enquadramento não selecionado.");
                    // This line is reached only when the dialog returned OK; a rate of 4 shows as
                    // "alíquota 4,00%".
                    ObjLaudo.Nota = "Enquadramento " + EnquadramentoSelecionado.Numero + ": alíquota " + EnquadramentoSelecionado.Aliquota.ToString("N2", Br) + "%";
                }
                var oEnviados = new ProdColecao();
                oEnviados.AddRange(oEnvio.Elements("Produto").Select(p => Ler<Produto.ProdEnvio>(p)));
                string sRetorno;
                using (var ws = new FormPro001.Calrelia.ConsultaProdutosSoapClient())
                    sRetorno = ws.MetodoConsultaProdutoXML(oEnvio.ToString());
                // A reply that does not start with "<" is taken as an error text from the service,
                // and the run ends with it before any parsing.
                if (!sRetorno.TrimStart().StartsWith("<")) throw new Exception("Calrelia: " + sRetorno);
                var oRetornados = new ProdColecaoRet();
                oRetornados.AddRange(XElement.Parse(sRetorno).Elements("Produto").Select(p => Ler<Produto.ProdRetorno>(p)));

                // The products not returned are the sent count minus the returned count, so 10
                // sent and 8 returned give 2.
                var ind = new Indicadores { totEnv = oEnviados.Count, totRet = oRetornados.Count, totProdNaoRet = oEnviados.Count - oRetornados.Count };
                foreach (Produto.ProdRetorno r in oRetornados)
                {
                    // First throws when a returned ID matches no sent product, and the catch then
                    // ends the whole laudo with code 1.
                    Produto.ProdEnvio e = oEnviados.First(p => p.ID == r.ID);
                    if (r.NCM != e.NCM) ind.indNCM++;
                    // The store's single CSTCSOSN field is compared with CSOSN for Simples
                    // Nacional and with CST otherwise.
                    if ((ObjLaudo.CRT == "1" ? r.CSOSN : r.CST) != e.CSTCSOSN) ind.indICMS++;
                    // Missing or unparsable rates count as 0 through Valor, so an empty rate on
                    // one side against 18 on the other counts as a difference.
                    if (Valor(r.pICMS) > Valor(e.pICMS)) ind.indICMSMaior++;
                    if (Valor(r.pICMS) < Valor(e.pICMS)) ind.indICMSMenor++;
                    if (r.CSTPISCOFINSSaida != e.CSTPISCOFINSSaida) ind.indPisCofinsSai++;
                    if (r.CSTPISCOFINSEntrada != e.CSTPISCOFINSEntrada) ind.indPisCofinsEnt++;
                    // Taxed outputs are CST 01 to 03: the store pays more when it taxes what the service doesn't, less the other way round.
                    if (Tributado(e.CSTPISCOFINSSaida) && !Tributado(r.CSTPISCOFINSSaida)) ind.indPisCofinsMaior++;
                    if (!Tributado(e.CSTPISCOFINSSaida) && Tributado(r.CSTPISCOFINSSaida)) ind.indPisCofinsMenor++;
                    // A missing code on either side counts as empty, so a null against "" is not a
                    // difference.
                    if ((r.naturezaReceitaIsentaPISCOFINS ?? "") != (e.naturezaReceitaIsentaPISCOFINS ?? "")) ind.indNatRecIsent++;
                }
                // Difference percentages are taken over the returned products, with 1 as the
                // divisor when none came back so the division cannot fail; 3 NCM differences among
                // 8 returned give 37.5.
                decimal dBase = ind.totRet == 0 ? 1 : ind.totRet;
                // Return coverage is taken over the sent products: 8 of 10 gives 80, and the
                // not-returned share is then 20; with nothing sent, both are 0.
                ind.totRetPerc = ind.totEnv == 0 ? 0 : ind.totRet * 100m / ind.totEnv;
                ind.totProdNaoRetPerc = ind.totEnv == 0 ? 0 : ind.totProdNaoRet * 100m / ind.totEnv;
                foreach (string s in new[] { "NCM", "ICMS", "ICMSMaior", "ICMSMenor", "PisCofinsSai", "PisCofinsEnt", "PisCofinsMaior", "PisCofinsMenor", "NatRecIsent" })
                    typeof(Indicadores).GetProperty("ind" + s + "Perc").SetValue(ind, (decimal)typeof(Indicadores).GetProperty("ind" + s).GetValue(ind) * 100m / dBase);

                var sHtml = new StringBuilder("<html><head><meta charset=\"utf-8\"><title>Laudo</title></head><body><h1>Laudo Fiscal</h1><table>");
                // Each public static ObjLaudo property becomes one table row.
                foreach (PropertyInfo oCampo in typeof(ObjLaudo).GetProperties(BindingFlags.Public | BindingFlags.Static))
                {
                    // An Indicadores property with the same name, ignoring case, replaces the
                    // ObjLaudo text: int counts become plain digits, names ending in Perc get two
                    // decimals and the rest none, so 37.5 becomes "37,50".
                    PropertyInfo oInd = typeof(Indicadores).GetProperty(oCampo.Name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
                    if (oInd != null) oCampo.SetValue(null, oInd.PropertyType == typeof(int) ? oInd.GetValue(ind).ToString() : ((decimal)oInd.GetValue(ind)).ToString(oCampo.Name.EndsWith("Perc") ? "N2" : "N0", Br));
                    // The text is HTML-encoded, and a null value shows as an empty cell.
                    sHtml.Append("<tr><td>" + oCampo.Name + "</td><td>" + System.Net.WebUtility.HtmlEncode((string)oCampo.GetValue(null) ?? "") + "</td></tr>");
                }
                // Written as UTF-8 without a byte-order mark, which matches the meta charset, to
                // "<Produto.xml>.html", replacing any earlier laudo.
                File.WriteAllText(args[0] + ".html", sHtml + "</table></body></html>", new UTF8Encoding(false));
                return 0;
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex.Message);
                return 1;
            }
        }

        // One product of the file: each property from the element of its name.
        static T Ler<T>(XElement oProduto) where T : new()
        {
            var o = new T();
            foreach (PropertyInfo p in typeof(T).GetProperties())
                if (oProduto.Element(p.Name) != null) p.SetValue(o, p.PropertyType == typeof(double) ? (object)(double)Valor((string)oProduto.Element(p.Name)) : ((string)oProduto.Element(p.Name)).Trim());
            return o;
        }

        /// <summary>
        /// The dot is the decimal separator, and commas are read as group separators; null or
        /// unparsable text gives 0.
        /// </summary>
        static decimal Valor(string s) => decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, out decimal d) ? d : 0;

        /// <summary>
        /// Only an exact two-digit match counts as taxed, so "1" does not.
        /// </summary>
        static bool Tributado(string sCst) => sCst == "01" || sCst == "02" || sCst == "03";
    }
}
