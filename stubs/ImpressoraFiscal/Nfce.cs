// The NFC-e printer and framework of the ImpressoraFiscal stand-in (see ImpressoraFiscal.cs).
using System.ComponentModel;
using System.Windows.Forms;

namespace ImpressoraFiscal
{
    /// <summary>The NFC-e printer: no printer here, every call fails with its reason in sMsg.</summary>
    public static class Nfce
    {
        public static object oTela;
        public static string _sTerminal = "";
        public static string _sNumSerie = "";

        private static bool SemImpressora(ref string sMsg)
        {
            sMsg = "Impressora Não Encontrada !";
            return false;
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

        public static bool TextoLivre(string sTexto, ref string sMsg, string sPorta) { return SemImpressora(ref sMsg); }
        public static bool VerificaImpressora(ref string sMsg, bool bMensagem) { return SemImpressora(ref sMsg); }
        public static bool AbrirGaveta() { return false; }
        /// <summary>Cancels the NFC-e being issued: with no printer none was issued.</summary>
        public static bool CancelaCupomAtual(string sOrigem, object oNfce, object oVenda = null, object oVendaAtual = null) { return false; }
        public static bool CancelaCupomAberto(ref string sMsg) { return SemImpressora(ref sMsg); }
        public static bool CancelaCupom(object oNfce, ref string sMsg) { return SemImpressora(ref sMsg); }
        public static bool InutilizarCupom(string sSerie, string sInicio, string sFim, string sJustificativa, ref string sMsg) { return SemImpressora(ref sMsg); }
        public static bool Reimprimir(object oNfce, ref string sMsg) { return SemImpressora(ref sMsg); }
        /// <summary>Sends the contingency notes: with no printer there are none.</summary>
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

    /// <summary>The NFC-e issuing screen of the sale: with no printer it issues nothing and says so.</summary>
    public class FormNfce : Form
    {
        public System.Collections.Generic.List<Nfce.ProdutoNfcE> _strProduto;
        public System.Collections.Generic.List<Nfce.PagamentoNFCe> _strPagamento;
        public object _strVenda;
        public object _strNfce;
        public bool _bFinalizou;
        public bool _bEmitiuNFCe;

        public FormNfce(object oConexao, string sTerminal)
        {
            Text = "NFC-e";
            Controls.Add(new Label { Text = "Impressora Não Encontrada !", Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter });
        }
    }

    /// <summary>The NFC-e printer's terminal set-up screen: with no printer, it says so.</summary>
    public class FormConfiguracao : Form
    {
        public FormConfiguracao()
        {
            Text = "Configurar Terminal";
            Controls.Add(new Label { Text = "Impressora Não Encontrada !", Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter });
        }
    }

    /// <summary>The framework's DANFE reprint screen, which only an activated framework opens.</summary>
    public class FormReimprimirDanfe : Form { }

    /// <summary>The vendor DLL's declarations; 068 FormBlocoX imports it and calls nothing in it.</summary>
    public static class BemaFI32 { }
}
