using System;
using System.Data;
using System.Windows.Forms;

namespace clsReport {
    /// <summary>
    /// Prints a text through FormReport, one report row (column RLinha) per line of the text, with
    /// the layout of the chosen report. 001 FuncaoClass prints the TEF receipt through it.
    /// </summary>
    public class Relatorio {

        public enum enumReport { TEF, CLI001, rpt0010, rpt0011 }

        // SemPreview prints without showing the report, which is what PrintDirect does.
        public enum enumTpPrint { Preview, PrintDirect, PrintWithDialog, PDF, Excel, Arquivo, SemPreview = PrintDirect }

        private readonly IWin32Window oTela;
        private readonly enumReport eReport;

        public Relatorio(IWin32Window pTela, enumReport penumReport) {
            oTela = pTela;
            eReport = penumReport;
        }

        public void Imprimir(string sNome, string sTexto, enumTpPrint eTpPrint) {
            DataTable dtReport = new DataTable();
            dtReport.Columns.Add("RLinha", typeof(string));
            foreach (string sLinha in sTexto.Split(new[] { "\r\n", "\n" }, StringSplitOptions.None))
                dtReport.Rows.Add(sLinha);

            using (FormReport oForm = new FormReport(eReport, dtReport, sNome, eTpPrint)) {
                oForm.ShowDialog(oTela);
            }
        }
    }
}
