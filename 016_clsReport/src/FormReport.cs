/*
 * Binds a DataTable of report lines to an embedded RDLC local report, then shows it in a viewer,
 * prints it, or writes it to a PDF, Excel or text file and opens that file, depending on the
 * output mode. The constructor stores the inputs and sets the window state, and the Load handler
 * builds the data source and hides the window for non-interactive modes. For each known report,
 * Load then calls AddParametro before Imprimir. AddParametro picks the RDLC and fills header
 * parameters, and stores landscape page settings in orps, which Imprimir reads for direct
 * printing. In PrintWithDialog mode the RenderingComplete handler opens the print dialog once
 * rendering finishes cleanly.
 */
using Auxiliares;
using Microsoft.Reporting.WinForms;
using System;
using System.Data;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;

namespace clsReport {
    public partial class FormReport : System.Windows.Forms.Form {

        /// <summary>
        /// Wraps dtReport under the dataset name the RDLC expects; it is created in
        /// FormReport_Load.
        /// </summary>
        private Microsoft.Reporting.WinForms.ReportDataSource rds1;
        private Microsoft.Reporting.WinForms.ReportViewer reportViewerRelatorio;
        private DataTable dtReport = null;
        private Relatorio.enumReport enumReport = Relatorio.enumReport.TEF;
        /// <summary>
        /// Header parameters, grown one at a time in AddParametro and then padded to the count the
        /// report declares.
        /// </summary>
        private ReportParameter[] oReportParameter = null;
        private Relatorio.enumTpPrint TpPrint = Relatorio.enumTpPrint.Preview;
        /// <summary>
        /// Default page settings of the chosen RDLC, kept only when the report is landscape;
        /// otherwise null.
        /// </summary>
        private ReportPageSettings orps = null;
        /// <summary>
        /// Built by the PrintDirect branch from orps; stays null for portrait reports.
        /// </summary>
        private PageSettings ops = null;
        private string PrinterName = "";
        private string ReportName = "";

        public FormReport(Relatorio.enumReport penumReport, DataTable pDtReport, string pReportName, Relatorio.enumTpPrint pTpPrint, string pPrinterName = "") {

            InitializeComponent();
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Relatórios";
            // Taken after InitializeComponent, so the window cannot shrink below its designer
            // size.
            this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);
            this.ControlBox = true;

            dtReport = pDtReport;
            enumReport = penumReport;
            ReportName = pReportName;
            TpPrint = pTpPrint;
            // A null printer name becomes empty, so the later comparisons with string.Empty decide
            // whether a printer was chosen.
            PrinterName = pPrinterName ?? "";

            //trata a janela
            switch (TpPrint) {
                // Output modes that need no viewer start minimized; Load later hides PrintDirect,
                // Excel and PDF, and PrintWithDialog stays minimized until rendering completes.
                case Relatorio.enumTpPrint.PrintDirect:
                case Relatorio.enumTpPrint.PrintWithDialog:
                case Relatorio.enumTpPrint.Excel:
                case Relatorio.enumTpPrint.PDF:
                    this.WindowState = System.Windows.Forms.FormWindowState.Minimized;
                    break;
                // Any other mode, including Preview and Arquivo, opens maximized with no taskbar
                // button.
                default:
                    this.ShowInTaskbar = false;
                    this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
                    break;
            }

            // Fill docking overrides the designer's fixed viewer size, so the report resizes with
            // the form.
            reportViewerRelatorio.Dock = DockStyle.Fill;
        }

        /// <summary>
        /// A minimize request (SC_MINIMIZE) is handled here and not passed on, so the form itself
        /// never minimizes.
        /// </summary>
        protected override void WndProc(ref Message m) {
            switch (m.Msg) {

                case 0x0112: //WM_SYSCOMMAND - Sistema mandou uma mensagem de commando

                    //comando de minimizar
                    if (m.WParam.ToInt32() == 0xF020) {
                        //mostra a área de trabalho
                        Publicas.objAUX.MostrarDesktop();
                        return; //para nao tratar mais a mensagem
                    }

                    break;
            }
            // Other messages and other system commands get default handling.
            base.WndProc(ref m);
        }


        /// <summary>
        /// iParamCount is the number of header parameters the RDLC declares, and sRDLCName selects
        /// the embedded resource clsReport.Report.&lt;name&gt;.rdlc.
        /// </summary>
        private void AddParametro(int iParamCount, string sRDLCName) {
            string sVlr;
            int iCnt = -1;

            reportViewerRelatorio.LocalReport.ReportEmbeddedResource = "clsReport.Report." + sRDLCName + ".rdlc";
            // The resource must be set first, because the page settings are read from that report.
            orps = reportViewerRelatorio.LocalReport.GetDefaultPageSettings();
            if (!orps.IsLandscape) orps = null;

            // With a count of zero (the TEF report) no parameters are set at all.
            if (iParamCount > 0) {

                // Only the leading run of rows whose RLinha starts with CAB is read; the first
                // other row ends the scan, so parameter CABn always comes from row n-1.
                for (int i = 0; i <= dtReport.Rows.Count - 1; i++) {
                    sVlr = dtReport.Rows[i]["RLinha"].ToString().Trim();
                    if (sVlr.Length > 3 && sVlr.Substring(0, 3) == "CAB") {
                        // Example: rows "CAB1=Title", "CAB2=", then data give ReportParameterCAB1
                        // the value RetString returns for the first row and, if that value is
                        // empty, "HIDE" for CAB2.
                        sVlr = Publicas.objSTR.RetString(sVlr, "=", 2);
                        if (oReportParameter == null) iCnt = 0;
                        else iCnt = oReportParameter.Count();

                        // iCnt is the current array length (0 while it is still null), so each
                        // header row appends one slot.
                        Array.Resize(ref oReportParameter, iCnt + 1);
                        oReportParameter[iCnt] = new ReportParameter("ReportParameterCAB" + (i + 1).ToString(), sVlr != "" ? sVlr : "HIDE", true);
                    } else {
                        break;
                    }
                }

                //elementos faltantes serão criados, mas visíveis, então serão inseridos como parâmetros escondidos
                Array.Resize(ref oReportParameter, iParamCount);
                // Resizing pads with nulls or drops CAB rows beyond the declared count; with 4
                // declared and 2 found, CAB3 and CAB4 get "HIDE". If no CAB rows existed, the
                // resize creates the array.
                for (int i = 0; i <= oReportParameter.Count() - 1; i++) {

                    if (oReportParameter[i] == null) {
                        oReportParameter[i] = new ReportParameter("ReportParameterCAB" + (i + 1).ToString(), "HIDE", true);
                    }

                }
                reportViewerRelatorio.LocalReport.SetParameters(oReportParameter);
            }

        }

        private void FormReport_Load(object sender, EventArgs e) {
            try {
                // The name must match the dataset name used inside the RDLC, or the report finds
                // no data.
                rds1 = new ReportDataSource(@"DataSetRLinha", dtReport);
                reportViewerRelatorio.LocalReport.DataSources.Clear();

                // The viewer name later becomes the print document name.
                reportViewerRelatorio.Name = ReportName;
                if (PrinterName != string.Empty) reportViewerRelatorio.PrinterSettings.PrinterName = PrinterName;
                reportViewerRelatorio.LocalReport.DataSources.Add(rds1);

                switch (TpPrint) {
                    case Relatorio.enumTpPrint.PrintDirect:
                    case Relatorio.enumTpPrint.Excel:
                    case Relatorio.enumTpPrint.PDF:
                        this.ShowInTaskbar = false;
                        this.Hide();
                        break;
                }

                // An enumReport value not matched here leaves the viewer without a report and
                // skips Imprimir.
                switch (enumReport) {

                    case Relatorio.enumReport.CLI001:
                        AddParametro(4, "rpt0005");
                        Imprimir();
                        break;

                    case Relatorio.enumReport.rpt0010:
                        AddParametro(4, "rpt0010");
                        Imprimir();
                        break;

                    case Relatorio.enumReport.rpt0011:
                        AddParametro(1, "rpt0011");
                        Imprimir();
                        break;

                    case Relatorio.enumReport.TEF:
                        AddParametro(0, "rpt0001");
                        Imprimir();
                        break;

                }

            } catch (Exception) {
                throw;
            } finally {
            }
        }

        /// <summary>
        /// Each mode produces its output from the report configured by AddParametro, and file or
        /// print modes close the form afterwards.
        /// </summary>
        private void Imprimir() {
            try {
                reportViewerRelatorio.LocalReport.EnableExternalImages = true;

                switch (TpPrint) {

                    case Relatorio.enumTpPrint.PDF:

                        // The file goes to the current working directory, is overwritten if
                        // present, and is then opened with the shell's default program.
                        string pdffile = "." + @"\" + ReportName + ".pdf";

                        reportViewerRelatorio.ProcessingMode = ProcessingMode.Local;

                        byte[] bytes = reportViewerRelatorio.LocalReport.Render("PDF", "");

                        using (FileStream file = new FileStream(pdffile, FileMode.Create)) {
                            file.Write(bytes, 0, bytes.Length);
                        }

                        if (System.IO.File.Exists(pdffile)) {
                            System.Diagnostics.Process.Start(pdffile);
                        }

                        this.Close();

                        break;

                    case Relatorio.enumTpPrint.PrintDirect:

                        if (orps != null) {
                            ops = new PageSettings();
                            ops.Margins = new Margins(1, 1, 1, 1);
                            ops.Landscape = true;
                            // Paper dimensions are swapped so the width is the larger side; a
                            // 827x1169 paper becomes 1169 wide by 827 high, matching the landscape
                            // flag.
                            if (orps.PaperSize.Height > orps.PaperSize.Width) {
                                ops.PaperSize = new PaperSize(orps.PaperSize.Kind.ToString(), orps.PaperSize.Height, orps.PaperSize.Width);
                            } else {
                                ops.PaperSize = new PaperSize(orps.PaperSize.Kind.ToString(), orps.PaperSize.Width, orps.PaperSize.Height);
                            }
                            reportViewerRelatorio.SetPageSettings(ops);
                        }

                        // ops is null here for portrait reports.
                        using (ReportPrintDocument printDoc = new ReportPrintDocument(reportViewerRelatorio.LocalReport, ops)) {

                            printDoc.DocumentName = reportViewerRelatorio.Name;

                            if (PrinterName != string.Empty) printDoc.PrinterSettings.PrinterName = PrinterName;

                            printDoc.Print();

                        }

                        this.Close();

                        break;

                    // RefreshReport starts rendering; the print dialog itself is opened in
                    // reportViewerRelatorio_RenderingComplete_1 once that finishes.
                    case Relatorio.enumTpPrint.PrintWithDialog:

                        if (ops != null) reportViewerRelatorio.SetPageSettings(ops);

                        reportViewerRelatorio.RefreshReport();
                        reportViewerRelatorio.SetDisplayMode(DisplayMode.PrintLayout);
                        reportViewerRelatorio.ZoomMode = ZoomMode.Percent;
                        break;

                    case Relatorio.enumTpPrint.Arquivo:

                        StringBuilder strBuilder = new StringBuilder();
                        string paf = "." + @"\" + ReportName + ".txt";
                        string sLinha;

                        // Only the first column is written, and CAB header lines are reduced to
                        // the part RetString returns for "=".
                        foreach (System.Data.DataRow r in dtReport.Rows) {
                            sLinha = r[0].ToString();
                            if (r[0].ToString().Length > 3 && r[0].ToString().Trim().StartsWith("CAB", StringComparison.Ordinal)) {
                                sLinha = Publicas.objSTR.RetString(sLinha, "=", 2);
                            } else
                                sLinha = r[0].ToString();
                            strBuilder.AppendLine(sLinha);
                        }
                        // AppendLine adds a newline per row, so the text is empty only when the
                        // table has no rows; then any old file is deleted and nothing is opened.
                        if (strBuilder.ToString() != string.Empty) File.WriteAllText(paf, strBuilder.ToString());
                        else File.Delete(paf);
                        if (File.Exists(paf)) System.Diagnostics.Process.Start(paf);
                        this.Close();

                        break;

                    case Relatorio.enumTpPrint.Excel:

                        // Same flow as PDF, rendered in the EXCEL format to ReportName.xls.
                        string xlsfile = "." + @"\" + ReportName + ".xls";

                        reportViewerRelatorio.ProcessingMode = ProcessingMode.Local;

                        byte[] xlsBytes = reportViewerRelatorio.LocalReport.Render("EXCEL", "");

                        using (FileStream file = new FileStream(xlsfile, FileMode.Create)) {
                            file.Write(xlsBytes, 0, xlsBytes.Length);
                        }

                        if (System.IO.File.Exists(xlsfile)) {
                            System.Diagnostics.Process.Start(xlsfile);
                        }
                        this.Close();

                        break;

                    // Preview shows the rendered report in the viewer at a percentage zoom.
                    default:
                        reportViewerRelatorio.RefreshReport();
                        reportViewerRelatorio.SetDisplayMode(DisplayMode.PrintLayout);
                        reportViewerRelatorio.ZoomMode = ZoomMode.Percent;
                        break;

                }

            } catch (Exception e) {
                // Errors are rethrown as a new Exception carrying only the message, prefixed with
                // "Imprimir: ".
                throw new Exception(@"Imprimir: " + e.Message);
            } finally {
            }
        }

        /// <summary>
        /// Runs after each viewer rendering and acts only when it had no exception and no warnings;
        /// only PrintWithDialog does anything, hiding the form before showing the dialog.
        /// </summary>
        private void reportViewerRelatorio_RenderingComplete_1(object sender, RenderingCompleteEventArgs e) {
            if (e.Exception == null && (e.Warnings == null || e.Warnings.Count < 1)) {
                switch (TpPrint) {
                    case Relatorio.enumTpPrint.PDF:
                        break;
                    case Relatorio.enumTpPrint.PrintDirect:
                        break;
                    case Relatorio.enumTpPrint.PrintWithDialog:
                        this.ShowInTaskbar = false;
                        this.Hide();
                        (sender as ReportViewer).PrintDialog();
                        break;
                }
            }

        }

    }
}
