// Stand-in for the fiscal printer (ECF) library ImpressoraFiscal, which drives the printer
// vendors' Windows DLLs on a device this machine does not have, and its NFC-e printer and
// framework. It holds only what 068's fiscal menu and ECF data screen, 001's administration and
// 004's point of sale call. No printer is attached here: every reading, printing or file
// request fails, leaving the reason in _sbErro, which the callers show through their own paths;
// the NFC-e printer, which issues the sale's NFC-e, and its framework are in Nfce.cs.
// Fiscal is the library's module: its members are reached by name wherever ImpressoraFiscal is imported.
using System.ComponentModel;
using System.Data;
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

        private static bool SemEcf()
        {
            _sbErro.Clear();
            _sbErro.Append("Impressora Fiscal Não Encontrada !");
            return false;
        }

        public static bool Leiturax(string sTipo, string sTerminal) { return SemEcf(); }
        public static bool MemoriaFiscal(string sTipo, string sTerminal, string sInicio, string sFinal, bool bSimplificada) { return SemEcf(); }
        public static bool MemoriaFiscalReducao(string sTipo, string sInicio, string sFinal, bool bSimplificada) { return SemEcf(); }
        public static bool ArquivoMF(string sTipo, string sArquivo) { return SemEcf(); }
        public static bool ArquivoMFD(string sTipo, bool bData, string sInicio, string sFinal, string sArquivo) { return SemEcf(); }
        public static bool ArquivoAC1704(string sTipo, bool bData, string sInicio, string sFinal, string sArquivo, string sChvPrivada, string sChvPublica) { return SemEcf(); }
        public static bool EspelhoMFD(string sTipo, bool bData, string sInicio, string sFinal, string sChvPublica, string sChvPrivada, string sArquivo) { return SemEcf(); }
        // A terminal that drives no fiscal printer (SAT "0", SAT homologation "M", NF-e "N") has no ECF settings to load.
        public static bool ArquivoEcf(Terminal oTerminal) { return System.Array.IndexOf(new[] { "0", "M", "N" }, (oTerminal.sTipo ?? "").Trim()) >= 0 || SemEcf(); }
        public static bool VersaoDll(string sTipo, StringBuilder sbVersao) { return SemEcf(); }
        public static bool ModeloEcf(string sTipo, ref string sModelo, ref string sMarca, ref string sNroSerie, ref string sCodNacional, ref string sTipoEcf) { return SemEcf(); }
        public static bool VersaoSb(string sTipo, ref string sVersao) { return SemEcf(); }
        public static bool DataSb(string sTipo, ref string sData) { return SemEcf(); }
        public static bool NumeroECF(string sTipo, ref string sNumero) { return SemEcf(); }
        public static bool NumeroCaixa(string sTipo, ref string sNumero) { return SemEcf(); }
        public static bool AbrirTef(string sTipo, Tef oTef, string sTerminal) { return SemEcf(); }
        public static bool EnviaTextoTef(string sTipo, string sTexto, string sTerminal) { return SemEcf(); }
        public static bool FechaTef(string sTipo, string sTerminal, ref DadosCupom oCupom) { return SemEcf(); }
        public static bool EnviaTextoRelatorio(string sTipo, string sTexto, string sSeparador, string sTerminal, int iColunas = 48) { return SemEcf(); }
        public static bool FechaRelatorio(string sTipo, string sTerminal, ref DadosCupom oCupom) { return SemEcf(); }
        public static bool VerificaImpressora(string sTipo) { return SemEcf(); }
        public static bool CupomFechado(string sTipo) { return SemEcf(); }
        public static string COO(string sTipo, string sTerminal) { SemEcf(); return ""; }
        public static bool DataHora(string sTipo, ref string sDataHora) { return SemEcf(); }
        public static bool AbrirGaveta(string sTipo) { return SemEcf(); }
        public static bool AbrirGaveta(string sTipo, ref string sMsg) { SemEcf(); sMsg = _sbErro.ToString(); return false; }
        public static bool AbrirCupom(string sTipo, ref Identificacao oIde, ref EstAbreCupom oEst, string sCodSitTrib, string sTerminal) { return SemEcf(); }
        public static bool ItemCupom(string sTipo, ref Item oItem, ref EstProduto oEst, bool bAdicional, string sTerminal) { return SemEcf(); }
        public static bool CancelaItemCupom(string sTipo, string sTerminal, ref string sMsg, int iItem) { SemEcf(); sMsg = _sbErro.ToString(); return false; }
        public static bool TotalizaCupom(string sTipo, bool bAdicional, Desconto oDesconto, string sTerminal) { return SemEcf(); }
        public static bool PagamentoCupom(string sTipo, System.Collections.Generic.List<Pagamento> lsPagamentos, bool bAdicional, string sTerminal) { return SemEcf(); }
        public static bool EncerrarCupom(string sTipo, EncerraCupom oEncerra, ref string sMsg, string sTerminal, bool bAdicional) { SemEcf(); sMsg = _sbErro.ToString(); return false; }
        public static bool CancelaCupom(string sTipo, string sTerminal, ref string sMsg, ref DadosCupom oCupom, string sRet = "") { SemEcf(); sMsg = _sbErro.ToString(); return false; }
        public static bool ReducaoZ(string sTipo, string sData, string sHora, string sTerminal) { return SemEcf(); }
        public static bool DadosReducaoZ(string sTipo, ref DataTable dtDadosEcf, ref DataTable dtEcf, string sTerminal) { return SemEcf(); }
        public static bool DadosAntesReducaoZ(string sTipo, ref DataTable dtEcf) { return SemEcf(); }
        public static bool ValidaNumerodeSerie(string sTipo, string sTerminal, string sNroSerie) { return SemEcf(); }
        public static bool GravarTagInfoIni_SN(string sTipo, string sTag, string sChave) { return SemEcf(); }
        /// <summary>Reads the printer's tax rates: with no printer there are none to read.</summary>
        public static void VerificaImposto() { SemEcf(); }
        public static bool Sangria(string sTipo, string sTerminal, string sValor, bool bSaida, ref DadosCupom oCupom, ref string sErro, string sMeio) { SemEcf(); sErro = _sbErro.ToString(); return false; }

        /// <summary>True when a counter the printer gave is missing: null, blank or not above zero.</summary>
        public static bool NullOrEmptyOrPositiveVal(string sValor)
        {
            decimal d;
            return string.IsNullOrWhiteSpace(sValor) || !decimal.TryParse(sValor.Trim(), out d) || d <= 0;
        }

        /// <summary>Carries the counters read before the Z reduction into the row read after it, where that row has none.</summary>
        public static void TransfereDadosAntesdaZ(DataTable dtAntes, DataTable dtEcf)
        {
            DataRow drAntes = dtAntes.Rows[0], drEcf = dtEcf.Rows[0];
            foreach (DataColumn oColuna in dtAntes.Columns)
                if (dtEcf.Columns.Contains(oColuna.ColumnName) && NullOrEmptyOrPositiveVal(drEcf[oColuna.ColumnName].ToString()))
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
