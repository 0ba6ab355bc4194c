/*
 * Renders a local report to in-memory pages as soon as it is built, then feeds them to the printer
 * through PrintDocument's page events, one stored page per OnPrintPage call. Disposing the
 * document frees the stored pages.
 */
using Microsoft.Reporting.WinForms;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Globalization;
using System.IO;

namespace clsReport {
    /// <summary>
    /// Prints a local report without showing it: the report is rendered as one image a page, and
    /// each printed page draws one. The page size is the one given, else the report's own.
    /// </summary>
    public class ReportPrintDocument : PrintDocument {

        private readonly List<Stream> lPaginas = new List<Stream>();
        private int iPagina;

        public ReportPrintDocument(LocalReport oReport, PageSettings oPageSettings) {
            PaperSize oPapel = oPageSettings != null ? oPageSettings.PaperSize : oReport.GetDefaultPageSettings().PaperSize;
            if (oPageSettings != null) DefaultPageSettings = oPageSettings;

            // PaperSize is in hundredths of an inch, so a width of 850 becomes "8.5in". Invariant
            // culture keeps the decimal point a dot on any locale.
            string sDeviceInfo = "<DeviceInfo><OutputFormat>EMF</OutputFormat>" +
                                 "<PageWidth>" + (oPapel.Width / 100m).ToString(CultureInfo.InvariantCulture) + "in</PageWidth>" +
                                 "<PageHeight>" + (oPapel.Height / 100m).ToString(CultureInfo.InvariantCulture) + "in</PageHeight></DeviceInfo>";
            Warning[] aWarnings;
            // Render calls this back once per page, so the list keeps the pages in order. Warnings
            // are discarded.
            oReport.Render("Image", sDeviceInfo, (sNome, sExtensao, oEncoding, sMime, bSeek) => {
                Stream oPagina = new MemoryStream();
                lPaginas.Add(oPagina);
                return oPagina;
            }, out aWarnings);
        }

        protected override void OnBeginPrint(PrintEventArgs e) {
            base.OnBeginPrint(e);
            // Reset so that printing the same document again starts at the first page.
            iPagina = 0;
        }

        protected override void OnPrintPage(PrintPageEventArgs e) {
            base.OnPrintPage(e);
            // Rewind, since rendering left the stream at its end.
            lPaginas[iPagina].Position = 0;
            using (Image oImagem = Image.FromStream(lPaginas[iPagina])) {
                e.Graphics.DrawImage(oImagem, e.PageBounds);
            }
            iPagina++;
            // With three pages, the third call leaves iPagina at 3 and ends the job.
            e.HasMorePages = iPagina < lPaginas.Count;
        }

        protected override void Dispose(bool disposing) {
            if (disposing) lPaginas.ForEach(s => s.Dispose());
            base.Dispose(disposing);
        }
    }
}
