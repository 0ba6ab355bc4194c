// The NFC-e printer and framework of the ImpressoraFiscal stand-in (see ImpressoraFiscal.cs). The printer
// issues the sale's NFC-e itself (FormNfce), in off-line contingency (tpEmis 9): each document is an XML file
// named by its access key in the terminal's NFC-e folder (NFCe\<terminal> in the working folder), its row
// written to TB_CFEC through 003, and its receipt printed by appending to the paper file Impressora.txt in
// the working folder. Cancellation, open-receipt cancellation, inutilização, reprint and free text act on
// those documents. The Invoicy framework is not activated, so 001's Adm takes the printer's own list.
using System;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;
using Almevik;

namespace ImpressoraFiscal
{
    /// <summary>The NFC-e printer: its documents in the terminal's NFC-e folder, its paper Impressora.txt.</summary>
    public static class Nfce
    {
        public static object oTela;
        public static string _sTerminal = "";
        public static string _sNumSerie = "";

        /// <summary>The printer's paper in the working folder.</summary>
        public const string Papel = "Impressora.txt";
        /// <summary>The NFC-e folders of all terminals, in the working folder.</summary>
        public const string Pastas = "NFCe";

        /// <summary>Prints the text: appends it to the paper, with a cut line.</summary>
        internal static void Imprimir(string sTexto)
        {
            File.AppendAllText(Papel, sTexto.TrimEnd() + Environment.NewLine + new string('-', 48) + Environment.NewLine, Encoding.Default);
        }

        /// <summary>Every document issued or voided: the XML files of the NFC-e folders.</summary>
        internal static XElement[] Documentos()
        {
            if (!Directory.Exists(Pastas)) return new XElement[0];
            return Directory.GetFiles(Pastas, "*.xml", SearchOption.AllDirectories).Select(f => { var x = XElement.Load(f); x.SetAttributeValue("arquivo", f); return x; }).ToArray();
        }

        /// <summary>The document of the access key, or null.</summary>
        internal static XElement Documento(string sChave)
        {
            if (string.IsNullOrWhiteSpace(sChave)) return null;
            return Documentos().FirstOrDefault(x => (string)x.Attribute("chave") == sChave.Trim());
        }

        internal static void Salvar(XElement x)
        {
            string sArquivo = (string)x.Attribute("arquivo");
            x.SetAttributeValue("arquivo", null);
            x.Save(sArquivo);
            x.SetAttributeValue("arquivo", sArquivo);
        }

        /// <summary>A value the program hands as text, with a decimal comma (pt-BR) or a decimal point.</summary>
        internal static decimal Valor(string s)
        {
            decimal d;
            s = (s ?? "").Trim();
            decimal.TryParse(s, NumberStyles.Number, s.Contains(",") ? new CultureInfo("pt-BR") : CultureInfo.InvariantCulture, out d);
            return d;
        }

        internal static string Texto(decimal d) { return d.ToString("0.00", CultureInfo.InvariantCulture); }

        /// <summary>The receipt (DANFE NFC-e) of a document, as the printer prints it.</summary>
        internal static string Danfe(XElement x, string sVia)
        {
            var ide = x.Element("ide");
            var sb = new StringBuilder();
            sb.AppendLine("CNPJ: " + (string)x.Element("emit").Element("CNPJ") + " " + (string)x.Element("emit").Element("xNome"));
            sb.AppendLine("DANFE NFC-e - Documento Auxiliar da Nota Fiscal de Consumidor Eletrônica" + sVia);
            foreach (var d in x.Elements("det"))
            {
                var p = d.Element("prod");
                sb.AppendLine(((string)d.Attribute("nItem")).PadLeft(3, '0') + " " + (string)p.Element("cProd") + " " + (string)p.Element("xProd"));
                sb.AppendLine("    " + (string)p.Element("qCom") + " " + (string)p.Element("uCom") + " x " + (string)p.Element("vUnCom") + " = " + (string)p.Element("vProd"));
            }
            var t = x.Element("total");
            sb.AppendLine("Qtd. Total de Itens: " + x.Elements("det").Count());
            sb.AppendLine("Valor Total R$: " + (string)t.Element("vProd"));
            sb.AppendLine("Descontos R$: " + (string)t.Element("vDesc"));
            sb.AppendLine("Acréscimos R$: " + (string)t.Element("vOutro"));
            sb.AppendLine("Valor a Pagar R$: " + (string)t.Element("vNF"));
            foreach (var p in x.Element("pag").Elements("detPag"))
                sb.AppendLine("Forma de Pagamento " + (string)p.Element("tPag") + ": " + (string)p.Element("vPag"));
            sb.AppendLine("Troco R$: " + (string)x.Element("pag").Element("vTroco"));
            var dest = x.Element("dest");
            sb.AppendLine(dest == null ? "Consumidor Não Identificado" : "Consumidor: " + (string)dest.Element("CPF_CNPJ") + " " + (string)dest.Element("xNome"));
            sb.AppendLine("NFC-e nº " + (string)ide.Element("nNF") + " Série " + (string)ide.Element("serie") + " " + (string)ide.Element("dhEmi"));
            sb.AppendLine("EMITIDA EM CONTINGÊNCIA");
            sb.AppendLine("Chave de Acesso: " + string.Join(" ", Enumerable.Range(0, 11).Select(i => ((string)x.Attribute("chave")).Substring(i * 4, 4))));
            return sb.ToString();
        }

        /// <summary>Cancels the document: marks it cancelled with its reason, prints the cancellation.</summary>
        internal static bool Cancelar(string sChave, string sJustificativa, ref string sMsg)
        {
            var x = Documento(sChave);
            if (x == null) { sMsg = "NFC-e Não Encontrada !"; return false; }
            if ((string)x.Element("situacao") == "cancelada") { sMsg = "NFC-e Já Cancelada !"; return false; }
            x.SetElementValue("situacao", "cancelada");
            x.SetElementValue("xJust", sJustificativa ?? "");
            x.SetElementValue("dhCanc", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"));
            Salvar(x);
            Imprimir("CANCELAMENTO DE NFC-e" + Environment.NewLine + "NFC-e nº " + (string)x.Element("ide").Element("nNF") + " Série " + (string)x.Element("ide").Element("serie") +
                     Environment.NewLine + "Chave de Acesso: " + sChave + Environment.NewLine + "Valor R$: " + (string)x.Element("total").Element("vNF") +
                     (string.IsNullOrEmpty(sJustificativa) ? "" : Environment.NewLine + "Justificativa: " + sJustificativa));
            return true;
        }

        /// <summary>A payment of the NFC-e.</summary>
        public struct PagamentoNFCe
        {
            public string sTpPgto;
            public string sVlrPgto;
            public decimal dValor;
            public string sCNPJ;
            public string sBandeira;
            public string sAutorizacao;
            public string sTipoIntegracao;
        }

        /// <summary>An item of the NFC-e.</summary>
        public struct ProdutoNfcE
        {
            public string sCodPrd, sDscPrd, sNcm, sCEST, sCfop, sUnidade, sQtd, sVlrUnitario, sVlrDesconto;
            public string sOrigem, sCodSitIcms, sIcms, sPerIcms, sCodPis, sPerPis, sCodCofins, sPerCofins;
        }

        /// <summary>The card brand's code in the NFC-e layout (tBand); 99 for any other.</summary>
        public static string RetCodBandeiraCA(string sCartao)
        {
            string s = (sCartao ?? "").ToUpperInvariant();
            string[][] aBandeiras = {
                new[] { "VISA", "01" }, new[] { "MASTER", "02" }, new[] { "AMERICAN", "03" }, new[] { "AMEX", "03" },
                new[] { "SOROCRED", "04" }, new[] { "DINERS", "05" }, new[] { "ELO", "06" }, new[] { "HIPER", "07" },
                new[] { "AURA", "08" }, new[] { "CABAL", "09" } };
            foreach (string[] a in aBandeiras)
                if (s.Contains(a[0])) return a[1];
            return "99";
        }

        /// <summary>Prints the text on the terminal's printer.</summary>
        public static bool TextoLivre(string sTexto, ref string sMsg, string sPorta) { Imprimir(sTexto ?? ""); return true; }
        /// <summary>The printer is its paper file in the working folder: always at hand.</summary>
        public static bool VerificaImpressora(ref string sMsg, bool bMensagem) { return true; }
        public static bool AbrirGaveta() { return true; }

        /// <summary>
        /// Cancels the NFC-e just issued for a sale that could not be recorded: the document and its TB_CFEC row.
        /// </summary>
        public static bool CancelaCupomAtual(string sOrigem, object oNfce, object oVenda = null, object oVendaAtual = null)
        {
            string sMsg = "";
            var n = (ProPublicas.DadosNfcE)oNfce;
            var x = Documento(n.sChaveAcesso);
            if (x == null || !Cancelar(n.sChaveAcesso, sOrigem, ref sMsg)) return false;
            n.sTpMov = "C";
            var v = new ProPublicas.VendaNfcE { sNroVda = (string)x.Element("venda").Attribute("numero"), sDtaVda = (string)x.Element("venda").Attribute("data"), sFlgAcrDesc = "A$" };
            ProPublicas.GravaNfcEBanco(n, v, ref sMsg);
            return true;
        }

        /// <summary>Cancels an NFC-e left open (issuing begun and never finished) on any terminal.</summary>
        public static bool CancelaCupomAberto(ref string sMsg)
        {
            var aAbertas = Documentos().Where(x => (string)x.Element("situacao") == "aberta").ToArray();
            if (aAbertas.Length == 0) { sMsg = "Não Há Cupom Aberto !"; return false; }
            foreach (var x in aAbertas)
                if (!Cancelar((string)x.Attribute("chave"), "Cupom aberto cancelado", ref sMsg)) return false;
            return true;
        }

        /// <summary>Cancels the NFC-e of the access key (the sale picked in 001's FormCfe), with its justification.</summary>
        public static bool CancelaCupom(object oNfce, ref string sMsg)
        {
            var n = (ProPublicas.DadosNfcE)oNfce;
            return Cancelar(n.sChaveAcesso, n.sJustificativa, ref sMsg);
        }

        /// <summary>Voids the numbers sInicio to sFim of the series: none of them issued or voided before.</summary>
        public static bool InutilizarCupom(string sSerie, string sInicio, string sFim, string sJustificativa, ref string sMsg)
        {
            long lSerie = (long)Valor(sSerie), lInicio = (long)Valor(sInicio), lFim = (long)Valor(sFim);
            if (lInicio < 1 || lFim < lInicio) { sMsg = "Faixa de Numeração Inválida !"; return false; }
            foreach (var x in Documentos().Where(d => (long)d.Element("ide").Element("serie") == lSerie))
                if ((long)x.Element("ide").Element("nNF") <= lFim && ((long?)x.Element("ide").Element("nNFFim") ?? (long)x.Element("ide").Element("nNF")) >= lInicio)
                { sMsg = "Número " + (string)x.Element("ide").Element("nNF") + " da Série " + lSerie + " Já Utilizado !"; return false; }
            Directory.CreateDirectory(Pastas);
            var i = new XElement("inutNFe", new XAttribute("chave", ""),
                new XElement("ide", new XElement("mod", "65"), new XElement("serie", lSerie), new XElement("nNF", lInicio), new XElement("nNFFim", lFim)),
                new XElement("xJust", sJustificativa ?? ""), new XElement("situacao", "inutilizada"));
            i.Save(Path.Combine(Pastas, "Inut-" + lSerie.ToString("000") + "-" + lInicio.ToString("000000000") + "-" + lFim.ToString("000000000") + ".xml"));
            Imprimir("INUTILIZAÇÃO DE NUMERAÇÃO NFC-e" + Environment.NewLine + "Série " + lSerie + " Números " + lInicio + " a " + lFim + Environment.NewLine + "Justificativa: " + sJustificativa);
            return true;
        }

        /// <summary>Prints the receipt of the NFC-e of the access key again.</summary>
        public static bool Reimprimir(object oNfce, ref string sMsg)
        {
            var x = Documento(((ProPublicas.DadosNfcE)oNfce).sChaveAcesso);
            if (x == null) { sMsg = "NFC-e Não Encontrada !"; return false; }
            Imprimir(Danfe(x, " - 2ª Via") + ((string)x.Element("situacao") == "cancelada" ? "NFC-e CANCELADA" : ""));
            return true;
        }

        /// <summary>Sends the contingency notes: with no SEFAZ to reach, they stay in the terminal's folder.</summary>
        public static void CtgValidade(object oTela, bool bAutomatico, string sTerminal) { }
    }

    /// <summary>The cancellation or voiding event the NFC-e framework sends.</summary>
    public class NFCeEventos
    {
        public string Justificativa = "";
        public string nNFI = "";
        public string nNFF = "";
        public string serie = "";
        public string mod = "";
        public string tpEvento = "";
    }

    /// <summary>The NFC-e framework; not activated here, so no action of it runs.</summary>
    public static class NFCeInvoicyFrameWork
    {
        public enum enum_ADM
        {
            [Description("Cancelamento")] CancelamentoNfe,
            [Description("Configurar Terminal")] ConfigurarTerminal,
            [Description("Inutilização")] Inutilizacao,
            [Description("Reimprimir")] Reimprimir
        }

        public class DadosNfce
        {
            public string sNumModelo = "";
            public string sNumSerie = "";
        }

        public class Dados
        {
            public DadosNfce oNfce = new DadosNfce();
            public NFCeEventos oEventos;
        }

        public static Dados _oNFCeDados = new Dados();
        public static object _oTela;
        public static object _tpConexao;
        public static string _sTerminal = "";
        public static string _sMensagem = "NFC-e Não Ativada !";

        public static bool Ativado(object oTela) { return false; }
        public static bool Configurado(bool bMensagem) { return false; }
        public static string GetSerieMaquina() { return ""; }
        public static bool NFCeCancelar() { return false; }
        public static bool NFCeInutilizar() { return false; }
        public static void NFCeConfigurar() { }
        public static void GravarNFCeEventos() { }
    }

    /// <summary>
    /// The NFC-e issuing screen of the sale: issues the NFC-e of _strVenda, _strProduto and _strPagamento on the
    /// series and model of _strNfce once shown, prints its receipt, records it in TB_CFEC and hands back _strNfce
    /// with its access key and number; it closes itself when done, and shows a failure's reason until OK.
    /// </summary>
    public class FormNfce : Form
    {
        public System.Collections.Generic.List<Nfce.ProdutoNfcE> _strProduto;
        public System.Collections.Generic.List<Nfce.PagamentoNFCe> _strPagamento;
        public ProPublicas.VendaNfcE _strVenda;
        public ProPublicas.DadosNfcE _strNfce;
        public bool _bFinalizou;
        public bool _bEmitiuNFCe;
        private readonly string _sTerminal;
        private readonly Label _lblMsg = new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter, Text = "Aguarde Emitindo NFC-e" };

        public FormNfce(object oConexao, string sTerminal)
        {
            _sTerminal = sTerminal;
            Text = "NFC-e";
            StartPosition = FormStartPosition.CenterParent;
            Size = new System.Drawing.Size(420, 160);
            var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.Cancel };
            Controls.Add(_lblMsg);
            Controls.Add(ok);
            AcceptButton = ok;
            CancelButton = ok;
            Shown += (s, e) => BeginInvoke(new Action(Emitir));
        }

        /// <summary>The access key of the NF-e layout: cUF, AAMM, CNPJ, mod, serie, nNF, tpEmis, cNF and the mod 11 check digit.</summary>
        public static string ChaveAcesso(string cUF, DateTime dEmissao, string sCnpj, string sModelo, long lSerie, long lNumero, string tpEmis, string cNF)
        {
            string s = cUF.PadLeft(2, '0') + dEmissao.ToString("yyMM") + new string(sCnpj.Where(char.IsDigit).ToArray()).PadLeft(14, '0') + sModelo.PadLeft(2, '0') +
                       lSerie.ToString("000") + lNumero.ToString("000000000") + tpEmis + cNF;
            int iSoma = 0, iPeso = 2;
            for (int i = s.Length - 1; i >= 0; i--) { iSoma += (s[i] - '0') * iPeso; iPeso = iPeso == 9 ? 2 : iPeso + 1; }
            int iResto = iSoma % 11;
            return s + (iResto < 2 ? 0 : 11 - iResto);
        }

        private void Emitir()
        {
            try
            {
                var drEmpresa = Auxiliares.Publicas.drEmpresa;
                string sUF = drEmpresa["UF"].ToString().Trim();
                string cUF = ProPublicas.BuscaCodUf(ProPublicas.sCodLoja, sUF, false);
                if (cUF == "") throw new Exception("Código da UF " + sUF + " Não Localizado !");
                DateTime dEmissao;
                if (!DateTime.TryParseExact(_strVenda.sDtaVda ?? "", new[] { "yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm:ss.fff" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out dEmissao))
                    dEmissao = DateTime.Now;
                long lSerie = (long)Nfce.Valor(_strNfce.sNumSerie);
                // The next number of the series: after every one issued or voided on it.
                long lNumero = 1 + Nfce.Documentos().Where(d => (long)d.Element("ide").Element("serie") == lSerie)
                                   .Select(d => (long?)d.Element("ide").Element("nNFFim") ?? (long)d.Element("ide").Element("nNF")).DefaultIfEmpty(0).Max();
                string sVenda = new string((_strVenda.sNroVda ?? "").Where(char.IsDigit).ToArray());
                string cNF = sVenda.PadLeft(8, '0').Substring(Math.Max(0, sVenda.Length - 8));
                string sChave = ChaveAcesso(cUF, dEmissao, drEmpresa["NRO_CNPJ"].ToString(), _strNfce.sNumModelo, lSerie, lNumero, "9", cNF);

                decimal dProdutos = 0, dDescItens = 0;
                var x = new XElement("NFe", new XAttribute("chave", sChave),
                    new XElement("ide", new XElement("cUF", cUF), new XElement("cNF", cNF), new XElement("natOp", "VENDA"), new XElement("mod", _strNfce.sNumModelo),
                        new XElement("serie", lSerie), new XElement("nNF", lNumero), new XElement("dhEmi", dEmissao.ToString("yyyy-MM-ddTHH:mm:ss")), new XElement("tpEmis", "9"),
                        new XElement("cDV", sChave.Substring(43)), new XElement("indPres", _strVenda.indPres)),
                    new XElement("emit", new XElement("CNPJ", drEmpresa["NRO_CNPJ"].ToString().Trim()), new XElement("xNome", drEmpresa["DSC_RAZAO_SOCIAL"].ToString().Trim())),
                    new XElement("venda", new XAttribute("numero", _strVenda.sNroVda ?? ""), new XAttribute("data", _strVenda.sDtaVda ?? ""), new XAttribute("terminal", _sTerminal)));
                if (!string.IsNullOrEmpty(_strVenda.sCnpjCpf))
                    x.Add(new XElement("dest", new XElement("CPF_CNPJ", _strVenda.sCnpjCpf), new XElement("xNome", _strVenda.sNome ?? "")));
                int iItem = 0;
                foreach (var p in _strProduto ?? new System.Collections.Generic.List<Nfce.ProdutoNfcE>())
                {
                    decimal dQtd = Nfce.Valor(p.sQtd), dUnit = Nfce.Valor(p.sVlrUnitario), dTotal = Math.Round(dQtd * dUnit, 2), dDescItem = Nfce.Valor(p.sVlrDesconto);
                    dProdutos += dTotal; dDescItens += dDescItem;
                    x.Add(new XElement("det", new XAttribute("nItem", ++iItem), new XElement("prod", new XElement("cProd", p.sCodPrd), new XElement("xProd", p.sDscPrd),
                        new XElement("NCM", p.sNcm), new XElement("CFOP", p.sCfop), new XElement("uCom", p.sUnidade), new XElement("qCom", dQtd.ToString("0.0000", CultureInfo.InvariantCulture)),
                        new XElement("vUnCom", Nfce.Texto(dUnit)), new XElement("vProd", Nfce.Texto(dTotal)), new XElement("vDesc", Nfce.Texto(dDescItem))),
                        new XElement("imposto", new XElement("ICMS", new XElement("orig", p.sOrigem), new XElement("CST", p.sCodSitIcms), new XElement("aliquota", p.sIcms)))));
                }
                // The sale's discount or surcharge: A/D, then $ (value) or % (of the products).
                string sFlg = _strVenda.sFlgAcrDesc ?? "D$";
                decimal dAjuste = Nfce.Valor(_strVenda.sVlrAcrDesc);
                if (sFlg.EndsWith("%")) dAjuste = Math.Round(dProdutos * dAjuste / 100, 2);
                decimal dDesc = dDescItens + (sFlg.StartsWith("D") ? dAjuste : 0), dOutro = sFlg.StartsWith("A") ? dAjuste : 0;
                decimal dNF = dProdutos - dDesc + dOutro;
                decimal dPago = 0;
                var pag = new XElement("pag");
                foreach (var p in _strPagamento ?? new System.Collections.Generic.List<Nfce.PagamentoNFCe>())
                {
                    decimal dValor = p.dValor != 0 ? p.dValor : Nfce.Valor(p.sVlrPgto);
                    dPago += dValor;
                    pag.Add(new XElement("detPag", new XElement("tPag", p.sTpPgto), new XElement("vPag", Nfce.Texto(dValor))));
                }
                if (dPago < dNF) throw new Exception("Pagamento (" + Nfce.Texto(dPago) + ") Menor que o Valor da NFC-e (" + Nfce.Texto(dNF) + ") !");
                pag.Add(new XElement("vTroco", Nfce.Texto(dPago - dNF)));
                x.Add(new XElement("total", new XElement("vProd", Nfce.Texto(dProdutos)), new XElement("vDesc", Nfce.Texto(dDesc)), new XElement("vOutro", Nfce.Texto(dOutro)), new XElement("vNF", Nfce.Texto(dNF))), pag,
                      new XElement("situacao", "aberta"));

                // Kept open in the terminal's folder while it prints, then issued.
                string sPasta = Path.Combine(Nfce.Pastas, _sTerminal);
                Directory.CreateDirectory(sPasta);
                x.SetAttributeValue("arquivo", Path.Combine(sPasta, sChave + ".xml"));
                Nfce.Salvar(x);
                Nfce.Imprimir(Nfce.Danfe(x, "") + string.Join(Environment.NewLine, Fiscal._lsMsgPromocional));
                x.SetElementValue("situacao", "emitida");
                Nfce.Salvar(x);
                _bEmitiuNFCe = true;
                _strNfce.sChaveAcesso = sChave;
                _strNfce.sNumNfce = lNumero.ToString();
                _strNfce.sProtocolo = "";
                string sMsg = "";
                _bFinalizou = ProPublicas.GravaNfcEBanco(_strNfce, _strVenda, ref sMsg);
                if (!_bFinalizou) throw new Exception("NFC-e Não Gravada !" + Environment.NewLine + sMsg);
                DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                _lblMsg.Text = ex.Message;
            }
        }
    }

    /// <summary>The NFC-e printer's terminal set-up: where it keeps its documents and prints.</summary>
    public class FormConfiguracao : Form
    {
        public FormConfiguracao()
        {
            Text = "Configurar Terminal";
            StartPosition = FormStartPosition.CenterParent;
            Size = new System.Drawing.Size(520, 160);
            var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(new Label { Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter,
                                     Text = "Documentos NFC-e: " + Path.GetFullPath(Nfce.Pastas) + Environment.NewLine + "Impressora: " + Path.GetFullPath(Nfce.Papel) });
            Controls.Add(ok);
            AcceptButton = ok;
            CancelButton = ok;
        }
    }

    /// <summary>The framework's DANFE reprint screen, which only an activated framework opens.</summary>
    public class FormReimprimirDanfe : Form { }

    /// <summary>The vendor DLL's declarations; 068 FormBlocoX imports it and calls nothing in it.</summary>
    public static class BemaFI32 { }
}
