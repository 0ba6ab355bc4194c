// Stand-in for the fiscal printer (ECF) library ImpressoraFiscal, which drives the printer
// vendors' Windows DLLs on a device this machine does not have, and its NFC-e printer and
// framework. It holds only what 068's fiscal menu and ECF data screen, 001's administration and
// 004's point of sale call. Fiscal is a working fiscal printer of its own: it keeps its memory
// (counters, grand total, the day's totals, the Z reductions) in Ecf.xml in the working folder and
// appends what it prints to Impressora.txt there; a refused call leaves the reason in _sbErro;
// the NFC-e printer, which issues the sale's NFC-e, and its framework are in Nfce.cs.
// Fiscal is the library's module: its members are reached by name wherever ImpressoraFiscal is imported.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace ImpressoraFiscal
{
    [Microsoft.VisualBasic.CompilerServices.StandardModule]
    public static class Fiscal
    {
        public static StringBuilder _sbErro = new StringBuilder();

        public struct Terminal
        {
            public string sTerminal;
            public string sTipo;
            public string sNroSerie;
            public string sImpressora;
            public string sPorta;
            public string sTexto;
            public int iVias;
        }

        /// <summary>A payment of the receipt.</summary>
        public struct Pagamento
        {
            public string sPagamento;
            public string sValor;
            public decimal dValor;
            public int iCdFPSis;
        }

        /// <summary>An item of the receipt, as the sale sends it.</summary>
        public struct Item
        {
            public string sCodigo;
            public string sDescricao;
            public string sQuantidade;
            public string sUnitario;
            public string sUnidade;
            public string sTributacao;
            public string sCodTributacao;
            public string sTipoDesconto;
            public string sVlDesconto;
            public string sVlAcrescimo;
            public string sFlgArredondamento;
            public int iSisCsDcQt;
            public int iSisCsDcVl;
        }

        /// <summary>What the printer answers for a printed item.</summary>
        public struct EstProduto
        {
            public string sCodigo;
            public string sLiquido;
            public string sSeqFis;
        }

        /// <summary>The buyer printed on the receipt.</summary>
        public struct Identificacao
        {
            public string sCpf;
            public string sNome;
            public string sEndereco;
        }

        /// <summary>What the printer answers when a receipt opens.</summary>
        public struct EstAbreCupom
        {
            public string sCoo;
            public string sCcf;
        }

        /// <summary>The closing of a receipt.</summary>
        public struct EncerraCupom
        {
            public bool bAdicional;
            public string sMensagem;
        }

        /// <summary>The discount or surcharge on the receipt's total.</summary>
        public struct Desconto
        {
            public string sFlag;
            public string sTipo;
            public string sValor;
        }

        public static System.Collections.Generic.List<string> _lsMsgPromocional = new System.Collections.Generic.List<string>();
        public static System.Collections.Generic.List<string> _lsMsgContribuinte = new System.Collections.Generic.List<string>();

        /// <summary>The document numbers of the last closed receipt or report.</summary>
        public struct DadosCupom
        {
            public string sCOO;
            public string sCCF;
            public string sGNF;
            public string sGRG;
            public string sCDC;
        }

        /// <summary>The payment a linked card voucher (CCD) prints against.</summary>
        public struct Tef
        {
            public string sCOO;
            public string sValor;
            public string sFormaPgto;
        }

        /// <summary>Shows the caller's message and the printer's last error.</summary>
        public static void ExibirMensagemErro(string sMsg = "")
        {
            string sTexto = (sMsg + "\n" + _sbErro).Trim();
            if (sTexto != "") MessageBox.Show(sTexto, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        // The printer's memory, kept in Ecf.xml in the working folder between runs: its counters, grand total and
        // serial, the document being printed, the day's totals since the last Z reduction and the reductions made.
        // What it prints is appended to Impressora.txt in the working folder, its paper.
        public class Memoria
        {
            public int COO, CCF, GNF, GRG, CDC, CRZ, CRO = 1;
            public decimal GT, Ajuste, Pago, UltimoTotal;
            public string Serie = "", Terminal = "", Modelo = "", Instalacao = "", Documento = "", UltimoCupom = "";
            public List<ItemImpresso> Itens = new List<ItemImpresso>();
            public Dia Movimento = new Dia();
            public List<Dia> Reducoes = new List<Dia>();
        }

        public class ItemImpresso
        {
            public string Codigo, Descricao, Tributo;
            public decimal Aliquota, Bruto, Desconto;
            public bool Cancelado;
        }

        /// <summary>The totals of a day's movement: the current one, or one closed by a Z reduction.</summary>
        public class Dia
        {
            public string Data = "", Reducao = "";
            public int CooInicial, CooFinal, CcfInicial, CcfFinal, CooReducao, Crz, Cro, QtdCancelado;
            public decimal GtInicial, GtFinal, Desconto, Acrescimo, Cancelamento, NaoFiscal;
            public List<Totalizador> Totais = new List<Totalizador>();
        }

        public class Totalizador
        {
            public string Tributo;
            public decimal Aliquota, Valor;
        }

        private const string sEstado = "Ecf.xml", sPapel = Nfce.Papel;
        private static readonly CultureInfo oBr = new CultureInfo("pt-BR");

        private static Memoria Ler()
        {
            if (!File.Exists(sEstado)) return new Memoria { Instalacao = DateTime.Now.ToString("yyyyMMdd HH:mm:ss") };
            using (FileStream f = File.OpenRead(sEstado)) return (Memoria)new XmlSerializer(typeof(Memoria)).Deserialize(f);
        }

        /// <summary>Keeps the memory and prints the lines given.</summary>
        private static bool Grava(Memoria m, params string[] aLinhas)
        {
            using (FileStream f = File.Create(sEstado)) new XmlSerializer(typeof(Memoria)).Serialize(f, m);
            File.AppendAllLines(sPapel, aLinhas.Where(s => s != null), Encoding.Default);
            _sbErro.Clear();
            return true;
        }

        private static bool Erro(string sMsg)
        {
            _sbErro.Clear();
            _sbErro.Append(sMsg);
            return false;
        }

        private static decimal Valor(string s)
        {
            decimal d;
            return decimal.TryParse((s ?? "").Trim(), NumberStyles.Number, CultureInfo.CurrentCulture, out d) ? d : 0;
        }

        private static string Fmt(decimal d) { return d.ToString("N2", oBr); }
        private static string Num(int i) { return i.ToString("000000"); }
        private static decimal Liquido(ItemImpresso i) { return i.Cancelado ? 0 : i.Bruto - i.Desconto; }
        private static decimal Total(Memoria m) { return m.Itens.Sum(i => Liquido(i)) + m.Ajuste; }

        /// <summary>Starts a document: the next COO, the first of the day's movement when none came since the last Z.</summary>
        private static List<string> Documento(Memoria m, string sTitulo)
        {
            m.COO++;
            if (m.Movimento.CooInicial == 0)
            {
                m.Movimento = new Dia { CooInicial = m.COO, Data = DateTime.Today.ToString("yyyy-MM-dd"), GtInicial = m.GT, Cro = m.CRO };
            }
            m.Movimento.CooFinal = m.COO;
            return new List<string> { new string('-', 48), DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "  COO:" + Num(m.COO), sTitulo };
        }

        private static void Dados(Memoria m, ref DadosCupom o)
        {
            o.sCOO = Num(m.COO); o.sCCF = Num(m.CCF); o.sGNF = Num(m.GNF); o.sGRG = Num(m.GRG); o.sCDC = m.CDC.ToString("0000");
        }

        /// <summary>The counters and totals of a movement, as the X reading, the Z reduction and the memory readings print them.</summary>
        private static IEnumerable<string> Relatorio(Dia d, decimal dGtFinal)
        {
            yield return "Movimento: " + d.Data + "  CRZ: " + d.Crz.ToString("0000") + "  CRO: " + d.Cro.ToString("000");
            yield return "COO: " + Num(d.CooInicial) + " a " + Num(d.CooFinal) + "  CCF: " + Num(d.CcfInicial) + " a " + Num(d.CcfFinal);
            yield return "GT inicial: " + Fmt(d.GtInicial) + "  GT final: " + Fmt(dGtFinal);
            yield return "VENDA BRUTA: " + Fmt(dGtFinal - d.GtInicial);
            yield return "CANCELAMENTOS: " + Fmt(d.Cancelamento) + " (" + d.QtdCancelado + ")  DESCONTOS: " + Fmt(d.Desconto) + "  ACRÉSCIMOS: " + Fmt(d.Acrescimo);
            foreach (Totalizador t in d.Totais) yield return "  " + t.Tributo + " " + Fmt(t.Aliquota) + "%  " + Fmt(t.Valor);
            yield return "VENDA LÍQUIDA: " + Fmt(d.Totais.Sum(t => t.Valor)) + "  NÃO FISCAL: " + Fmt(d.NaoFiscal);
        }

        /// <summary>The row of TB_ECF's columns that the cash position reads before and after the Z reduction.</summary>
        private static DataTable TabelaEcf(Memoria m, Dia d, decimal dGtFinal)
        {
            DataTable dt = new DataTable("ECF");
            foreach (string s in new[] { "DTA_ECF", "DTA_REDUCAO", "COO_REDUCAOZ", "COO_INICIAL", "COO_FINAL", "CCF_INICIAL", "CCF_FINAL", "NRO_REDUCAOZ", "NRO_REINICIO", "NRO_SERIE" })
                dt.Columns.Add(s, typeof(string));
            foreach (string s in new[] { "NRO_GTINICIAL", "NRO_GTFINAL", "QTD_CANCELADO", "VLR_ACRESCIMO", "VLR_CANCELAMENTO", "VLR_DESCONTO", "VLR_NAO_FISCAL" })
                dt.Columns.Add(s, typeof(decimal));
            dt.Rows.Add(d.Data, d.Reducao, d.CooReducao == 0 ? "" : Num(d.CooReducao), Num(d.CooInicial), Num(d.CooFinal), Num(d.CcfInicial), Num(d.CcfFinal),
                        d.Crz == 0 ? "" : d.Crz.ToString(), d.Cro.ToString(), m.Serie, d.GtInicial, dGtFinal, (decimal)d.QtdCancelado, d.Acrescimo, d.Cancelamento, d.Desconto, d.NaoFiscal);
            return dt;
        }

        private static DateTime Data(string s)
        {
            DateTime d;
            DateTime.TryParseExact((s ?? "").Trim(), new[] { "dd/MM/yyyy", "yyyyMMdd", "yyyy-MM-dd", "dd/MM/yy", "ddMMyyyy", "ddMMyy" }, oBr, DateTimeStyles.None, out d);
            return d;
        }

        /// <summary>Prints the reductions in the memory whose date (or CRZ, bCrz) lies between sInicio and sFinal.</summary>
        private static bool LeituraMemoria(bool bCrz, string sInicio, string sFinal, bool bSimplificada)
        {
            Memoria m = Ler();
            if (m.Documento != "") return Erro("Documento Aberto na Impressora !");
            m.GNF++;
            List<string> ls = Documento(m, "LEITURA DA MEMÓRIA FISCAL " + (bSimplificada ? "SIMPLIFICADA" : "COMPLETA"));
            ls.Add((bCrz ? "CRZ " : "Período ") + sInicio + " a " + sFinal);
            foreach (Dia d in m.Reducoes)
            {
                bool bDentro = bCrz ? d.Crz >= Valor(sInicio) && d.Crz <= Valor(sFinal)
                                    : string.Compare(d.Data, Data(sInicio).ToString("yyyy-MM-dd")) >= 0 && string.Compare(d.Data, Data(sFinal).ToString("yyyy-MM-dd")) <= 0;
                if (!bDentro) continue;
                if (bSimplificada) ls.Add("CRZ " + d.Crz.ToString("0000") + "  " + d.Data + "  COO Z " + Num(d.CooReducao) + "  VENDA BRUTA " + Fmt(d.GtFinal - d.GtInicial));
                else ls.AddRange(Relatorio(d, d.GtFinal));
            }
            return Grava(m, ls.ToArray());
        }

        public static bool Leiturax(string sTipo, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "") return Erro("Documento Aberto na Impressora !");
            m.GNF++;
            List<string> ls = Documento(m, "LEITURA X");
            ls.AddRange(Relatorio(m.Movimento, m.GT));
            return Grava(m, ls.ToArray());
        }
        public static bool MemoriaFiscal(string sTipo, string sTerminal, string sInicio, string sFinal, bool bSimplificada) { return LeituraMemoria(false, sInicio, sFinal, bSimplificada); }
        public static bool MemoriaFiscalReducao(string sTipo, string sInicio, string sFinal, bool bSimplificada) { return LeituraMemoria(true, sInicio, sFinal, bSimplificada); }
        /// <summary>Writes the fiscal memory's reductions to sArquivo.</summary>
        public static bool ArquivoMF(string sTipo, string sArquivo) { return Arquivo(sArquivo, Ler().Reducoes.SelectMany(d => Relatorio(d, d.GtFinal))); }

        /// <summary>Writes the lines to sArquivo, its folder made where it is missing.</summary>
        private static bool Arquivo(string sArquivo, IEnumerable<string> aLinhas)
        {
            try
            {
                sArquivo = sArquivo.Replace('\\', Path.DirectorySeparatorChar);
                if (Path.GetDirectoryName(sArquivo) != "") Directory.CreateDirectory(Path.GetDirectoryName(sArquivo));
                File.WriteAllLines(sArquivo, aLinhas);
                return !Erro("");
            }
            catch (Exception ex)
            {
                return Erro(ex.Message);
            }
        }

        /// <summary>Writes the documents on the paper whose date (bData) or COO lies between sInicio and sFinal to sArquivo.</summary>
        private static bool Fita(bool bData, string sInicio, string sFinal, string sArquivo)
        {
            List<string> ls = new List<string>();
            bool bDentro = false;
            foreach (string s in File.Exists(sPapel) ? File.ReadAllLines(sPapel) : new string[0])
            {
                int i = s.IndexOf("  COO:");
                if (i == 19 && !s.StartsWith("FIM"))
                    bDentro = bData ? Data(s.Substring(0, 10)) >= Data(sInicio) && Data(s.Substring(0, 10)) <= Data(sFinal)
                                    : Valor(s.Substring(i + 6)) >= Valor(sInicio) && Valor(s.Substring(i + 6)) <= Valor(sFinal);
                if (bDentro) ls.Add(s);
            }
            return Arquivo(sArquivo, ls);
        }
        public static bool ArquivoMFD(string sTipo, bool bData, string sInicio, string sFinal, string sArquivo) { return Fita(bData, sInicio, sFinal, sArquivo); }
        public static bool ArquivoAC1704(string sTipo, bool bData, string sInicio, string sFinal, string sArquivo, string sChvPrivada, string sChvPublica) { return Fita(bData, sInicio, sFinal, sArquivo); }
        public static bool EspelhoMFD(string sTipo, bool bData, string sInicio, string sFinal, string sChvPublica, string sChvPrivada, string sArquivo) { return Fita(bData, sInicio, sFinal, sArquivo); }

        /// <summary>Loads the terminal's printer: a fiscal printer takes the terminal's number and model.</summary>
        public static bool ArquivoEcf(Terminal oTerminal)
        {
            if (System.Array.IndexOf(new[] { "0", "M", "N" }, (oTerminal.sTipo ?? "").Trim()) >= 0) return !Erro("");
            Memoria m = Ler();
            m.Terminal = (oTerminal.sTerminal ?? "").Trim();
            m.Modelo = (oTerminal.sImpressora ?? "").Trim();
            return Grava(m);
        }
        public static bool VersaoDll(string sTipo, StringBuilder sbVersao) { sbVersao.Append(typeof(Fiscal).Assembly.GetName().Version); return !Erro(""); }
        public static bool ModeloEcf(string sTipo, ref string sModelo, ref string sMarca, ref string sNroSerie, ref string sCodNacional, ref string sTipoEcf)
        {
            Memoria m = Ler();
            sModelo = m.Modelo; sMarca = ""; sNroSerie = m.Serie; sCodNacional = ""; sTipoEcf = "ECF-IF";
            return !Erro("");
        }
        public static bool VersaoSb(string sTipo, ref string sVersao) { sVersao = typeof(Fiscal).Assembly.GetName().Version.ToString(); return !Erro(""); }
        public static bool DataSb(string sTipo, ref string sData) { sData = Ler().Instalacao; return !Erro(""); }
        public static bool NumeroECF(string sTipo, ref string sNumero) { sNumero = Ler().Terminal.PadLeft(3, '0'); return !Erro(""); }
        public static bool NumeroCaixa(string sTipo, ref string sNumero) { sNumero = Ler().Terminal.PadLeft(3, '0'); return !Erro(""); }

        /// <summary>Opens the card voucher (CCD) linked to receipt oTef.sCOO.</summary>
        public static bool AbrirTef(string sTipo, Tef oTef, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "") return Erro("Documento Aberto na Impressora !");
            m.GNF++; m.CDC++;
            m.Documento = "CCD";
            List<string> ls = Documento(m, "COMPROVANTE CRÉDITO OU DÉBITO");
            ls.Add("COO do cupom: " + oTef.sCOO + "  " + oTef.sFormaPgto + "  R$ " + oTef.sValor);
            return Grava(m, ls.ToArray());
        }
        public static bool EnviaTextoTef(string sTipo, string sTexto, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "CCD") return Erro("Comprovante Não Está Aberto !");
            return Grava(m, (sTexto ?? "").Split(new[] { "\r\n", "\r", "\n" }, StringSplitOptions.None));
        }
        public static bool FechaTef(string sTipo, string sTerminal, ref DadosCupom oCupom) { return Fecha("CCD", "Comprovante Não Está Aberto !", ref oCupom); }

        /// <summary>Closes the open document of kind sDocumento and hands back the counters.</summary>
        private static bool Fecha(string sDocumento, string sErro, ref DadosCupom oCupom)
        {
            Memoria m = Ler();
            if (m.Documento != sDocumento) return Erro(sErro);
            m.Documento = "";
            Dados(m, ref oCupom);
            return Grava(m);
        }

        /// <summary>Prints text on the management report, opening one when none is open; lines longer than iColunas wrap.</summary>
        public static bool EnviaTextoRelatorio(string sTipo, string sTexto, string sSeparador, string sTerminal, int iColunas = 48)
        {
            Memoria m = Ler();
            if (m.Documento != "" && m.Documento != "RG") return Erro("Documento Aberto na Impressora !");
            List<string> ls = new List<string>();
            if (m.Documento == "")
            {
                m.GNF++; m.GRG++;
                m.Documento = "RG";
                ls = Documento(m, "RELATÓRIO GERENCIAL");
            }
            foreach (string s in (sTexto ?? "").Split(new[] { string.IsNullOrEmpty(sSeparador) ? "\n" : sSeparador }, StringSplitOptions.None))
                for (int i = 0; i == 0 || i < s.Length; i += iColunas) ls.Add(s.Substring(i, System.Math.Min(iColunas, s.Length - i)));
            return Grava(m, ls.ToArray());
        }
        public static bool FechaRelatorio(string sTipo, string sTerminal, ref DadosCupom oCupom) { return Fecha("RG", "Relatório Gerencial Não Está Aberto !", ref oCupom); }
        public static bool VerificaImpressora(string sTipo) { return !Erro(""); }
        public static bool CupomFechado(string sTipo) { _sbErro.Clear(); return Ler().Documento != "CF"; }
        public static string COO(string sTipo, string sTerminal) { _sbErro.Clear(); return Num(Ler().COO); }
        public static bool DataHora(string sTipo, ref string sDataHora) { sDataHora = DateTime.Now.ToString("yyyyMMdd HH:mm:ss"); return !Erro(""); }
        public static bool AbrirGaveta(string sTipo) { return !Erro(""); }
        public static bool AbrirGaveta(string sTipo, ref string sMsg) { sMsg = ""; return !Erro(""); }

        /// <summary>Opens a receipt (next COO and CCF); after the day's Z reduction the printer sells no more that day.</summary>
        public static bool AbrirCupom(string sTipo, ref Identificacao oIde, ref EstAbreCupom oEst, string sCodSitTrib, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "") return Erro("Documento Aberto na Impressora !");
            if (m.Reducoes.Count > 0 && m.Reducoes[m.Reducoes.Count - 1].Reducao.StartsWith(DateTime.Today.ToString("yyyy-MM-dd"))) return Erro("Redução Z Já Emitida Hoje !");
            m.CCF++;
            List<string> ls = Documento(m, "CCF:" + Num(m.CCF) + "  CUPOM FISCAL");
            if (m.Movimento.CcfInicial == 0) m.Movimento.CcfInicial = m.CCF;
            m.Movimento.CcfFinal = m.CCF;
            m.Documento = "CF";
            m.Itens.Clear();
            m.Ajuste = m.Pago = 0;
            oEst.sCoo = Num(m.COO);
            oEst.sCcf = Num(m.CCF);
            if (!string.IsNullOrWhiteSpace(oIde.sCpf)) ls.Add("CPF/CNPJ: " + oIde.sCpf + "  " + oIde.sNome + "  " + oIde.sEndereco);
            return Grava(m, ls.ToArray());
        }
        public static bool ItemCupom(string sTipo, ref Item oItem, ref EstProduto oEst, bool bAdicional, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "CF") return Erro("Cupom Fiscal Não Está Aberto !");
            ItemImpresso i = new ItemImpresso { Codigo = oItem.sCodigo, Descricao = (oItem.sDescricao ?? "").Split('#').Last(), Tributo = (oItem.sCodTributacao ?? "").Trim(),
                                                Aliquota = Valor(oItem.sTributacao), Bruto = System.Math.Round(Valor(oItem.sQuantidade) * Valor(oItem.sUnitario), 2), Desconto = Valor(oItem.sVlDesconto) };
            m.Itens.Add(i);
            m.GT += i.Bruto;
            oEst.sSeqFis = m.Itens.Count.ToString();
            oEst.sLiquido = Fmt(Liquido(i));
            return Grava(m, m.Itens.Count.ToString("000") + " " + i.Codigo + " " + i.Descricao,
                         "    " + oItem.sQuantidade + " " + oItem.sUnidade + " x " + oItem.sUnitario + "  " + i.Tributo + Fmt(i.Aliquota) + "%  " + Fmt(i.Bruto),
                         i.Desconto != 0 ? "    desconto item -" + Fmt(i.Desconto) : null);
        }
        public static bool CancelaItemCupom(string sTipo, string sTerminal, ref string sMsg, int iItem)
        {
            Memoria m = Ler();
            if (m.Documento != "CF" || iItem < 1 || iItem > m.Itens.Count || m.Itens[iItem - 1].Cancelado)
            {
                sMsg = "Item " + iItem + " Não Pode Ser Cancelado !";
                return Erro(sMsg);
            }
            ItemImpresso i = m.Itens[iItem - 1];
            i.Cancelado = true;
            m.Movimento.Cancelamento += i.Bruto;
            m.Movimento.QtdCancelado++;
            sMsg = "";
            return Grava(m, "CANCELAMENTO ITEM " + iItem.ToString("000") + " " + i.Codigo + "  -" + Fmt(i.Bruto));
        }

        /// <summary>The subtotal and the discount (sFlag "D") or surcharge ("A") on it, in value ("$") or percent ("%").</summary>
        public static bool TotalizaCupom(string sTipo, bool bAdicional, Desconto oDesconto, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "CF") return Erro("Cupom Fiscal Não Está Aberto !");
            decimal dSubtotal = Total(m) - m.Ajuste, d = Valor(oDesconto.sValor);
            if (oDesconto.sTipo == "%") d = System.Math.Round(dSubtotal * d / 100, 2);
            if (m.Ajuste > 0) m.GT -= m.Ajuste;
            m.Ajuste = oDesconto.sFlag == "A" ? d : -d;
            if (m.Ajuste > 0) m.GT += m.Ajuste;
            return Grava(m, "SUBTOTAL R$ " + Fmt(dSubtotal), d != 0 ? (m.Ajuste > 0 ? "ACRÉSCIMO " : "DESCONTO -") + Fmt(d) : null, "TOTAL R$ " + Fmt(dSubtotal + m.Ajuste));
        }
        public static bool PagamentoCupom(string sTipo, List<Pagamento> lsPagamentos, bool bAdicional, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "CF") return Erro("Cupom Fiscal Não Está Aberto !");
            List<string> ls = new List<string>();
            foreach (Pagamento p in lsPagamentos)
            {
                decimal d = p.dValor != 0 ? p.dValor : Valor(p.sValor);
                m.Pago += d;
                ls.Add((p.sPagamento ?? "").Trim() + "  " + Fmt(d));
            }
            decimal dTotal = Total(m);
            if (m.Pago < dTotal) return Erro("Pagamento Insuficiente: Faltam " + Fmt(dTotal - m.Pago) + " !");
            if (m.Pago > dTotal) ls.Add("TROCO R$ " + Fmt(m.Pago - dTotal));
            return Grava(m, ls.ToArray());
        }

        /// <summary>Closes the paid receipt: its items go to the day's totals by tax rate, its discounts and surcharge beside them.</summary>
        public static bool EncerrarCupom(string sTipo, EncerraCupom oEncerra, ref string sMsg, string sTerminal, bool bAdicional)
        {
            Memoria m = Ler();
            decimal dTotal = Total(m);
            if (m.Documento != "CF" || m.Pago < dTotal)
            {
                sMsg = m.Documento != "CF" ? "Cupom Fiscal Não Está Aberto !" : "Cupom Fiscal Não Está Pago !";
                return Erro(sMsg);
            }
            foreach (ItemImpresso i in m.Itens.Where(i => !i.Cancelado))
            {
                Totalizador t = m.Movimento.Totais.FirstOrDefault(x => x.Tributo == i.Tributo && x.Aliquota == i.Aliquota);
                if (t == null) m.Movimento.Totais.Add(t = new Totalizador { Tributo = i.Tributo, Aliquota = i.Aliquota });
                t.Valor += Liquido(i);
                m.Movimento.Desconto += i.Desconto;
            }
            if (m.Ajuste < 0) m.Movimento.Desconto -= m.Ajuste; else m.Movimento.Acrescimo += m.Ajuste;
            m.Documento = "";
            m.UltimoCupom = Num(m.COO);
            m.UltimoTotal = dTotal;
            List<string> ls = new List<string>(_lsMsgPromocional);
            if (!string.IsNullOrWhiteSpace(oEncerra.sMensagem)) ls.Add(oEncerra.sMensagem);
            ls.Add("FIM DO CUPOM COO:" + Num(m.COO));
            sMsg = "";
            return Grava(m, ls.ToArray());
        }

        /// <summary>Cancels the open receipt, or else the last one closed, which leaves the day's totals.</summary>
        public static bool CancelaCupom(string sTipo, string sTerminal, ref string sMsg, ref DadosCupom oCupom, string sRet = "")
        {
            Memoria m = Ler();
            string sCupom = m.Documento == "CF" ? Num(m.COO) : m.UltimoCupom;
            if ((m.Documento != "" && m.Documento != "CF") || sCupom == "")
            {
                sMsg = "Não Há Cupom Fiscal Para Cancelar !";
                return Erro(sMsg);
            }
            if (m.Documento != "CF")
                foreach (ItemImpresso i in m.Itens.Where(i => !i.Cancelado))
                {
                    m.Movimento.Totais.First(x => x.Tributo == i.Tributo && x.Aliquota == i.Aliquota).Valor -= Liquido(i);
                    m.Movimento.Desconto -= i.Desconto;
                }
            if (m.Documento != "CF") { if (m.Ajuste < 0) m.Movimento.Desconto += m.Ajuste; else m.Movimento.Acrescimo -= m.Ajuste; }
            decimal dValor = m.Itens.Where(i => !i.Cancelado).Sum(i => i.Bruto);
            m.Movimento.Cancelamento += dValor;
            m.Movimento.QtdCancelado++;
            m.Documento = m.UltimoCupom = "";
            m.Itens.Clear();
            m.Ajuste = m.Pago = 0;
            List<string> ls = Documento(m, "CUPOM FISCAL CANCELADO");
            ls.Add("COO: " + sCupom + "  VALOR CANCELADO -" + Fmt(dValor));
            Dados(m, ref oCupom);
            sMsg = "";
            return Grava(m, ls.ToArray());
        }

        /// <summary>Prints the Z reduction of movement date sData and closes the day's totals into the memory.</summary>
        public static bool ReducaoZ(string sTipo, string sData, string sHora, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Documento != "") return Erro("Documento Aberto na Impressora !");
            List<string> ls = Documento(m, "REDUÇÃO Z");
            Dia d = m.Movimento;
            m.CRZ++;
            d.Data = Data(sData) == DateTime.MinValue ? d.Data : Data(sData).ToString("yyyy-MM-dd");
            d.Reducao = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss");
            d.CooReducao = m.COO;
            d.Crz = m.CRZ;
            d.GtFinal = m.GT;
            ls.AddRange(Relatorio(d, d.GtFinal));
            m.Reducoes.Add(d);
            m.Movimento = new Dia();
            m.UltimoCupom = "";
            return Grava(m, ls.ToArray());
        }

        /// <summary>The last Z reduction: its counters (dtEcf) and its totals by tax rate (dtDadosEcf).</summary>
        public static bool DadosReducaoZ(string sTipo, ref DataTable dtDadosEcf, ref DataTable dtEcf, string sTerminal)
        {
            Memoria m = Ler();
            if (m.Reducoes.Count == 0) return Erro("Nenhuma Redução Z na Memória Fiscal !");
            Dia d = m.Reducoes[m.Reducoes.Count - 1];
            dtEcf = TabelaEcf(m, d, d.GtFinal);
            dtDadosEcf = new DataTable("DADOS_ECF");
            dtDadosEcf.Columns.Add("COD_TRIBUTADO", typeof(string));
            dtDadosEcf.Columns.Add("PER_TRIBUTACAO", typeof(decimal));
            dtDadosEcf.Columns.Add("VLR_VENDA", typeof(decimal));
            foreach (Totalizador t in d.Totais) dtDadosEcf.Rows.Add(t.Tributo, t.Aliquota, t.Valor);
            return !Erro("");
        }

        /// <summary>The day's counters before the Z reduction.</summary>
        public static bool DadosAntesReducaoZ(string sTipo, ref DataTable dtEcf)
        {
            Memoria m = Ler();
            dtEcf = TabelaEcf(m, m.Movimento, m.GT);
            return !Erro("");
        }

        /// <summary>A printer takes the first serial number handed to it and then answers whether the one handed is its own.</summary>
        public static bool ValidaNumerodeSerie(string sTipo, string sTerminal, string sNroSerie)
        {
            Memoria m = Ler();
            sNroSerie = (sNroSerie ?? "").Trim();
            if (m.Serie == "" && sNroSerie != "") { m.Serie = sNroSerie; Grava(m); }
            return sNroSerie == "" || sNroSerie == m.Serie ? !Erro("") : Erro("Número de Série " + sNroSerie + " Não Confere com o da Impressora (" + m.Serie + ") !");
        }
        public static bool GravarTagInfoIni_SN(string sTipo, string sTag, string sChave) { return !Erro(""); }
        /// <summary>Reads the printer's tax rates: the printer takes any rate an item hands it.</summary>
        public static void VerificaImposto() { _sbErro.Clear(); }

        /// <summary>A withdrawal (bSaida) or supply of sValor, printed as a non-fiscal document and counted in the day's non-fiscal total.</summary>
        public static bool Sangria(string sTipo, string sTerminal, string sValor, bool bSaida, ref DadosCupom oCupom, ref string sErro, string sMeio)
        {
            Memoria m = Ler();
            if (m.Documento != "")
            {
                sErro = "Documento Aberto na Impressora !";
                return Erro(sErro);
            }
            m.GNF++;
            decimal d = Valor(sValor);
            List<string> ls = Documento(m, "COMPROVANTE NÃO FISCAL");
            m.Movimento.NaoFiscal += d;
            ls.Add((bSaida ? "SANGRIA " : "SUPRIMENTO ") + sMeio + "  R$ " + Fmt(d));
            Dados(m, ref oCupom);
            sErro = "";
            return Grava(m, ls.ToArray());
        }

        /// <summary>True when a counter the printer gave is missing: null, blank or not above zero.</summary>
        public static bool NullOrEmptyOrPositiveVal(string sValor)
        {
            decimal d;
            return string.IsNullOrWhiteSpace(sValor) || !decimal.TryParse(sValor.Trim(), out d) || d <= 0;
        }

        /// <summary>Carries the counters read before the Z reduction into the row read after it, where that row has none
        /// (a date or other text that it holds stays).</summary>
        public static void TransfereDadosAntesdaZ(DataTable dtAntes, DataTable dtEcf)
        {
            DataRow drAntes = dtAntes.Rows[0], drEcf = dtEcf.Rows[0];
            decimal d;
            foreach (DataColumn oColuna in dtAntes.Columns)
                if (dtEcf.Columns.Contains(oColuna.ColumnName) && NullOrEmptyOrPositiveVal(drEcf[oColuna.ColumnName].ToString()) &&
                    (drEcf[oColuna.ColumnName].ToString().Trim() == "" || decimal.TryParse(drEcf[oColuna.ColumnName].ToString(), out d)))
                    drEcf[oColuna.ColumnName] = drAntes[oColuna];
        }

        /// <summary>Appends the lines of sbLog to the terminal's ECF log in the working folder.</summary>
        public static void GravaLog(string sTipo, StringBuilder sbLog, string sTerminal)
        {
            System.IO.File.AppendAllText("ECF" + sTerminal + ".LOG", System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + " [" + sTipo + "] " + sbLog + System.Environment.NewLine);
        }
    }
}

namespace ImpressoraFiscal.Migrate
{
    public enum EnvioIdeMod
    {
        [XmlEnum("55")] _55_NF_e_Nota_Fiscal_Eletronica = 55,
        [XmlEnum("65")] _65_NFC_e_Nota_Fiscal_de_Consumidor_Eletronci = 65
    }
}
