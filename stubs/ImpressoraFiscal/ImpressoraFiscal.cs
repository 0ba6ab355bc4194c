// Stand-in for the fiscal printer (ECF) library ImpressoraFiscal, which drives the printer
// vendors' Windows DLLs on a device this machine does not have. It holds only what 068's
// fiscal menu and ECF data screen call. No printer is attached here: every reading or file
// request fails, leaving the reason in _sbErro, which the callers show through their own paths.
using System.Text;

namespace ImpressoraFiscal
{
    public static class Fiscal
    {
        public static StringBuilder _sbErro = new StringBuilder();

        public class Terminal
        {
            public string sTerminal = "";
            public string sTipo = "";
            public string sNroSerie = "";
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
        public static bool ArquivoEcf(Terminal oTerminal) { return SemEcf(); }
        public static bool VersaoDll(string sTipo, StringBuilder sbVersao) { return SemEcf(); }
        public static bool ModeloEcf(string sTipo, ref string sModelo, ref string sMarca, ref string sNroSerie, ref string sCodNacional, ref string sTipoEcf) { return SemEcf(); }
        public static bool VersaoSb(string sTipo, ref string sVersao) { return SemEcf(); }
        public static bool DataSb(string sTipo, ref string sData) { return SemEcf(); }
        public static bool NumeroECF(string sTipo, ref string sNumero) { return SemEcf(); }
        public static bool NumeroCaixa(string sTipo, ref string sNumero) { return SemEcf(); }
    }

    /// <summary>The vendor DLL's declarations; 068 FormBlocoX imports it and calls nothing in it.</summary>
    public static class BemaFI32 { }
}
