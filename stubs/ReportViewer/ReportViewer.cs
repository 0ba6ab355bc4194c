// Stand-in for Microsoft's ReportViewer control for Windows Forms (Microsoft.Reporting.WinForms),
// a report renderer that no package registry serves. It holds only the members the project's
// files call. It lays out nothing of the report definition (.rdlc): it reads the definition's data
// sets, their fields and its page size, and shows the bound data plainly, the parameters first
// ("name: value"), then one line per row of each data set (fields joined by " | "). Render writes
// the same rows as a minimal PDF, as an Excel XML spreadsheet, or as one PNG image per page.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using System.Windows.Forms;
using System.Xml.Linq;

namespace Microsoft.Reporting.WinForms {

    public enum ProcessingMode { Local, Remote }

    public enum ZoomMode { FullPage, PageWidth, Percent }

    public enum DisplayMode { Normal, PrintLayout }

    /// <summary>A rendering warning. This stand-in raises none.</summary>
    public sealed class Warning {
    }

    public delegate Stream CreateStreamCallback(string name, string extension, Encoding encoding, string mimeType, bool willSeek);

    public delegate void RenderingCompleteEventHandler(object sender, RenderingCompleteEventArgs e);

    public class RenderingCompleteEventArgs : EventArgs {
        public RenderingCompleteEventArgs(IList<Warning> warnings, Exception exception) {
            Warnings = warnings;
            Exception = exception;
        }

        public IList<Warning> Warnings { get; }
        public Exception Exception { get; }
    }

    public class ReportParameter {
        public ReportParameter(string name, string value) : this(name, value, true) {
        }

        /// <summary>
        /// The visible argument is ignored here, whereas the library's ReportParameter keeps it in
        /// its Visible property.
        /// </summary>
        public ReportParameter(string name, string value, bool visible) {
            Name = name;
            Values.Add(value);
        }

        public string Name { get; set; }
        public StringCollection Values { get; } = new StringCollection();
    }

    public class ReportDataSource {
        public ReportDataSource() {
        }

        public ReportDataSource(string name, object dataSourceValue) {
            Name = name;
            Value = dataSourceValue;
        }

        public string Name { get; set; }

        /// <summary>A DataTable, a BindingSource or any list; each item's fields are read by name.</summary>
        public object Value { get; set; }
    }

    /// <summary>Paper of the report's definition; sizes in hundredths of an inch, as PaperSize takes them.</summary>
    public class ReportPageSettings {
        internal ReportPageSettings(SizeF oPolegadas) {
            PaperSize = new PaperSize("Custom", (int)Math.Round(oPolegadas.Width * 100), (int)Math.Round(oPolegadas.Height * 100));
            IsLandscape = oPolegadas.Width > oPolegadas.Height;
        }

        public PaperSize PaperSize { get; }
        public bool IsLandscape { get; }
    }

    public class ServerReport {
        public Uri ReportServerUrl { get; set; }
    }

    public sealed class LocalReport {
        private string sRecurso = "";
        private Assembly oAssembly;
        private readonly List<ReportParameter> lParametros = new List<ReportParameter>();

        /// <summary>The definition's name among the resources of the assembly that sets it.</summary>
        public string ReportEmbeddedResource {
            get { return sRecurso; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                sRecurso = value;
                oAssembly = Assembly.GetCallingAssembly();
            }
        }

        public bool EnableExternalImages { get; set; }
        public Collection<ReportDataSource> DataSources { get; } = new Collection<ReportDataSource>();

        public void SetParameters(ReportParameter parameter) {
            SetParameters(new[] { parameter });
        }

        /// <summary>A parameter set again under the same name replaces the earlier value.</summary>
        public void SetParameters(IEnumerable<ReportParameter> parameters) {
            // Any name is accepted without checking the definition, whereas the library's
            // LocalReport throws when a parameter is not defined in the report.
            foreach (ReportParameter p in parameters) {
                lParametros.RemoveAll(x => x.Name == p.Name);
                lParametros.Add(p);
            }
        }

        public ReportPageSettings GetDefaultPageSettings() {
            return new ReportPageSettings(Pagina(Definicao(), null));
        }

        /// <summary>"PDF" and "EXCEL" give the whole file; "IMAGE" gives the first page.</summary>
        public byte[] Render(string format, string deviceInfo) {
            byte[] aPrimeira = null;
            Warning[] aAvisos;
            Render(format, deviceInfo, (n, e, c, m, s) => new MemoryStream(), out aAvisos, s => aPrimeira = aPrimeira ?? ((MemoryStream)s).ToArray());
            return aPrimeira;
        }

        /// <summary>Writes the file to one stream of createStream, or each page to its own for "IMAGE".</summary>
        public void Render(string format, string deviceInfo, CreateStreamCallback createStream, out Warning[] warnings) {
            Render(format, deviceInfo, createStream, out warnings, s => { });
        }

        private void Render(string sFormato, string sDevice, CreateStreamCallback oCriar, out Warning[] aAvisos, Action<Stream> oPronto) {
            XDocument xDef = Definicao();
            List<string[]> lTabela = Tabela(xDef);
            SizeF oPagina = Pagina(xDef, sDevice);
            aAvisos = new Warning[0];
            Stream oSaida;

            switch ((sFormato ?? "").ToUpperInvariant()) {
                case "PDF":
                    oSaida = oCriar(sRecurso, "pdf", null, "application/pdf", false);
                    Pdf(oSaida, Linhas(lTabela), oPagina);
                    oPronto(oSaida);
                    break;
                case "EXCEL":
                    // An Excel 2003 XML workbook goes out under the .xls extension, whereas the
                    // library's EXCEL renderer writes a binary Excel 97-2003 file.
                    oSaida = oCriar(sRecurso, "xls", Encoding.UTF8, "application/vnd.ms-excel", false);
                    Planilha(lTabela).Save(oSaida);
                    oPronto(oSaida);
                    break;
                // Each page becomes a PNG whatever OutputFormat the device info names, whereas the
                // library's IMAGE renderer honours OutputFormat and defaults to TIFF.
                case "IMAGE":
                    List<string> lLinhas = Linhas(lTabela);
                    int iLinha = 0, iPagina = 0;
                    do {
                        using (Bitmap oImagem = new Bitmap((int)(oPagina.Width * 96), (int)(oPagina.Height * 96))) {
                            oImagem.SetResolution(96, 96);
                            using (Graphics g = Graphics.FromImage(oImagem)) {
                                g.Clear(Color.White);
                                iLinha = DesenharPagina(g, new RectangleF(24, 24, oImagem.Width - 48, oImagem.Height - 48), lLinhas, iLinha);
                            }
                            oSaida = oCriar("pagina" + (++iPagina), "png", null, "image/png", true);
                            oImagem.Save(oSaida, ImageFormat.Png);
                            oPronto(oSaida);
                        }
                    } while (iLinha < lLinhas.Count);
                    break;
                default:
                    throw new NotSupportedException("Formato de saída não suportado: " + sFormato);
            }
        }

        /// <summary>The report's rows as text lines, as the viewer shows them.</summary>
        internal List<string> Linhas() {
            return Linhas(Tabela(Definicao()));
        }

        private XDocument Definicao() {
            Stream oDef = string.IsNullOrEmpty(sRecurso) || oAssembly == null ? null : oAssembly.GetManifestResourceStream(sRecurso);
            if (oDef == null) throw new InvalidOperationException("A definição do relatório '" + sRecurso + "' não foi encontrada.");
            using (oDef) return XDocument.Load(oDef);
        }

        /// <summary>Parameters as [name, value] rows; then, for each data set of the definition, its
        /// bound source's rows with the fields in the definition's order (a header row of field names
        /// only when there are several).</summary>
        private List<string[]> Tabela(XDocument xDef) {
            List<string[]> lTabela = lParametros.Select(p => new[] { p.Name, string.Join(", ", p.Values.Cast<string>()) }).ToList();
            foreach (XElement xSet in xDef.Descendants().Where(x => x.Name.LocalName == "DataSet")) {
                string sNome = (string)xSet.Attribute("Name");
                ReportDataSource oFonte = DataSources.FirstOrDefault(d => d.Name == sNome);
                if (oFonte == null) throw new InvalidOperationException("Nenhuma fonte de dados foi informada para o conjunto '" + sNome + "'.");
                string[] aCampos = xSet.Descendants().Where(x => x.Name.LocalName == "Field")
                    .Select(x => (string)x.Elements().FirstOrDefault(d => d.Name.LocalName == "DataField") ?? (string)x.Attribute("Name")).ToArray();
                if (aCampos.Length > 1) lTabela.Add(aCampos);
                foreach (object oItem in Itens(oFonte.Value)) {
                    PropertyDescriptorCollection oProps = TypeDescriptor.GetProperties(oItem);
                    lTabela.Add(aCampos.Select(c => Convert.ToString(oProps.Find(c, true)?.GetValue(oItem), CultureInfo.CurrentCulture)).ToArray());
                }
            }
            return lTabela;
        }

        private static IEnumerable Itens(object oValor) {
            if (oValor is IListSource) oValor = ((IListSource)oValor).GetList();
            return oValor as IEnumerable ?? new object[0];
        }

        private static List<string> Linhas(List<string[]> lTabela) {
            return lTabela.Select(l => string.Join(" | ", l)).ToList();
        }

        /// <summary>Page size in inches: the device info's PageWidth/PageHeight, else the definition's, else A4.</summary>
        private static SizeF Pagina(XDocument xDef, string sDevice) {
            XElement xDevice = string.IsNullOrWhiteSpace(sDevice) ? null : XElement.Parse(sDevice);
            Func<string, float, float> Medida = (sNome, fPadrao) => {
                XElement x = xDevice?.Element(sNome) ?? xDef.Descendants().FirstOrDefault(e => e.Name.LocalName == sNome);
                return x == null ? fPadrao : Polegadas(x.Value);
            };
            return new SizeF(Medida("PageWidth", 8.27f), Medida("PageHeight", 11.69f));
        }

        private static float Polegadas(string sMedida) {
            string s = sMedida.Trim().ToLowerInvariant();
            float f = float.Parse(s.Substring(0, s.Length - 2), CultureInfo.InvariantCulture);
            switch (s.Substring(s.Length - 2)) {
                case "cm": return f / 2.54f;
                case "mm": return f / 25.4f;
                case "pt": return f / 72f;
                default: return f;
            }
        }

        /// <summary>Draws lines from iInicio until the area is full; returns the first line left over.</summary>
        internal static int DesenharPagina(Graphics g, RectangleF oArea, IList<string> lLinhas, int iInicio) {
            using (Font oFonte = new Font(FontFamily.GenericMonospace, 9f)) {
                float fAltura = oFonte.GetHeight(g), y = oArea.Top;
                int i = iInicio;
                for (; i < lLinhas.Count && (y + fAltura <= oArea.Bottom || i == iInicio); i++, y += fAltura)
                    g.DrawString(lLinhas[i], oFonte, Brushes.Black, oArea.Left, y);
                return i;
            }
        }

        /// <summary>A PDF of the lines in Courier 9pt, split into pages of the report's size.</summary>
        private static void Pdf(Stream oSaida, List<string> lLinhas, SizeF oPolegadas) {
            Encoding oLatin = Encoding.GetEncoding(28591);
            float fLargura = oPolegadas.Width * 72, fAltura = oPolegadas.Height * 72;
            int iPorPagina = Math.Max(1, (int)((fAltura - 72) / 11));
            List<List<string>> lPaginas = new List<List<string>>();
            for (int i = 0; i < lLinhas.Count || lPaginas.Count == 0; i += iPorPagina)
                lPaginas.Add(lLinhas.Skip(i).Take(iPorPagina).ToList());

            MemoryStream ms = new MemoryStream();
            List<long> lPosicoes = new List<long>();
            Action<string> Escrever = s => { byte[] b = oLatin.GetBytes(s); ms.Write(b, 0, b.Length); };
            Action<string> Objeto = s => { lPosicoes.Add(ms.Position); Escrever((lPosicoes.Count) + " 0 obj\n" + s + "\nendobj\n"); };

            Escrever("%PDF-1.4\n");
            Objeto("<< /Type /Catalog /Pages 2 0 R >>");
            Objeto("<< /Type /Pages /Count " + lPaginas.Count + " /Kids [" + string.Join(" ", lPaginas.Select((p, i) => (4 + 2 * i) + " 0 R")) + "] >>");
            Objeto("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            foreach (List<string> lPagina in lPaginas) {
                StringBuilder sb = new StringBuilder("BT /F1 9 Tf 11 TL 36 " + (fAltura - 45).ToString("0.##", CultureInfo.InvariantCulture) + " Td\n");
                foreach (string sLinha in lPagina)
                    sb.Append("(" + new string(sLinha.Select(c => c < ' ' ? ' ' : c).ToArray()).Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)") + ") Tj T*\n");
                sb.Append("ET");
                Objeto("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + fLargura.ToString("0.##", CultureInfo.InvariantCulture) + " " + fAltura.ToString("0.##", CultureInfo.InvariantCulture) +
                       "] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (lPosicoes.Count + 2) + " 0 R >>");
                Objeto("<< /Length " + oLatin.GetByteCount(sb.ToString()) + " >>\nstream\n" + sb + "\nendstream");
            }
            long lXref = ms.Position;
            Escrever("xref\n0 " + (lPosicoes.Count + 1) + "\n0000000000 65535 f \n" + string.Concat(lPosicoes.Select(p => p.ToString("D10") + " 00000 n \n")) +
                     "trailer\n<< /Size " + (lPosicoes.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + lXref + "\n%%EOF\n");
            ms.WriteTo(oSaida);
        }

        /// <summary>An Excel 2003 XML spreadsheet with one cell per value.</summary>
        private static XDocument Planilha(List<string[]> lTabela) {
            XNamespace ss = "urn:schemas-microsoft-com:office:spreadsheet";
            return new XDocument(new XDeclaration("1.0", "utf-8", null),
                new XProcessingInstruction("mso-application", "progid=\"Excel.Sheet\""),
                new XElement(ss + "Workbook", new XAttribute("xmlns", ss.NamespaceName), new XAttribute(XNamespace.Xmlns + "ss", ss.NamespaceName),
                    new XElement(ss + "Worksheet", new XAttribute(ss + "Name", "Relatorio"),
                        new XElement(ss + "Table", lTabela.Select(l => new XElement(ss + "Row",
                            l.Select(c => new XElement(ss + "Cell", new XElement(ss + "Data", new XAttribute(ss + "Type", "String"), c)))))))));
        }
    }

    /// <summary>Shows the report's lines as text. RefreshReport renders at once and raises RenderingComplete;
    /// an error shows in place of the report, as the control does.</summary>
    public class ReportViewer : UserControl {
        private readonly TextBox txtRelatorio = new TextBox {
            Multiline = true, ReadOnly = true, WordWrap = false, ScrollBars = ScrollBars.Both,
            Dock = DockStyle.Fill, Font = new Font(FontFamily.GenericMonospace, 9f), BackColor = Color.White
        };
        private PageSettings oPagina;

        public ReportViewer() {
            Controls.Add(txtRelatorio);
        }

        public event RenderingCompleteEventHandler RenderingComplete;

        public LocalReport LocalReport { get; } = new LocalReport();
        public ServerReport ServerReport { get; } = new ServerReport();
        public PrinterSettings PrinterSettings { get; } = new PrinterSettings();
        /// <summary>
        /// ProcessingMode, ZoomMode, DocumentMapWidth and the Show flags are only stored. There is
        /// no toolbar, zoom or document map here, and Remote still shows the LocalReport, whereas
        /// the control changes its display and report source by them.
        /// </summary>
        public ProcessingMode ProcessingMode { get; set; }
        public ZoomMode ZoomMode { get; set; }
        public int DocumentMapWidth { get; set; }
        public bool ShowBackButton { get; set; } = true;
        public bool ShowContextMenu { get; set; } = true;
        public bool ShowCredentialPrompts { get; set; } = true;
        public bool ShowDocumentMapButton { get; set; } = true;
        public bool ShowExportButton { get; set; } = true;
        public bool ShowFindControls { get; set; } = true;
        public bool ShowParameterPrompts { get; set; } = true;
        public bool ShowPrintButton { get; set; } = true;
        public bool ShowPromptAreaButton { get; set; } = true;
        public bool ShowRefreshButton { get; set; } = true;
        public bool ShowStopButton { get; set; } = true;
        public bool ShowZoomControl { get; set; } = true;

        /// <summary>
        /// The report is built synchronously, so RenderingComplete fires before RefreshReport
        /// returns, whereas the control processes the report in the background and raises the event
        /// later.
        /// </summary>
        public void RefreshReport() {
            Exception oErro = null;
            try {
                txtRelatorio.Text = string.Join(Environment.NewLine, LocalReport.Linhas());
            } catch (Exception ex) {
                oErro = ex;
                txtRelatorio.Text = ex.Message;
            }
            RenderingComplete?.Invoke(this, new RenderingCompleteEventArgs(new List<Warning>(), oErro));
        }

        /// <summary>Both modes show the same text.</summary>
        public void SetDisplayMode(DisplayMode mode) {
        }

        public void SetPageSettings(PageSettings pageSettings) {
            oPagina = pageSettings;
        }

        /// <summary>Asks for the printer and prints the report's lines.</summary>
        public DialogResult PrintDialog() {
            List<string> lLinhas = LocalReport.Linhas();
            using (PrintDocument oDoc = new PrintDocument { DocumentName = Name, PrinterSettings = PrinterSettings })
            using (PrintDialog oDialogo = new PrintDialog { Document = oDoc, UseEXDialog = true }) {
                if (oPagina != null) oDoc.DefaultPageSettings = oPagina;
                int iLinha = 0;
                oDoc.PrintPage += (s, e) => {
                    iLinha = LocalReport.DesenharPagina(e.Graphics, e.MarginBounds, lLinhas, iLinha);
                    e.HasMorePages = iLinha < lLinhas.Count;
                };
                DialogResult eResposta = oDialogo.ShowDialog(this);
                if (eResposta == DialogResult.OK) oDoc.Print();
                return eResposta;
            }
        }
    }
}
