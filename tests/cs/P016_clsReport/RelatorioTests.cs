using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using clsReport;
using Xunit;

namespace Tests.P016
{
    public class RelatorioTests
    {
        /// <summary>
        /// Prints a text through Relatorio as 001 FuncaoClass does, and returns the failures that
        /// reach the program's exception handler. A report left open (a preview, or a failed print)
        /// is closed once the window waits for the user, so that Imprimir returns.
        /// </summary>
        static List<string> Imprimir(string sNome, string sTexto, Relatorio.enumTpPrint eModo)
        {
            var lErros = new List<string>();
            Thread oThread = Thread.CurrentThread;
            ThreadExceptionEventHandler oErro = (s, e) =>
            {
                if (Thread.CurrentThread == oThread) lErros.Add(e.Exception.Message);
            };
            EventHandler oParado = (s, e) =>
            {
                if (Thread.CurrentThread != oThread) return;
                foreach (FormReport f in Application.OpenForms.OfType<FormReport>().Where(f => !f.InvokeRequired).ToList()) f.Close();
            };
            Application.ThreadException += oErro;
            Application.Idle += oParado;
            try
            {
                new Relatorio(null, Relatorio.enumReport.TEF).Imprimir(sNome, sTexto, eModo);
            }
            finally
            {
                Application.ThreadException -= oErro;
                Application.Idle -= oParado;
            }
            return lErros;
        }

        /// <summary>Runs the print and returns the file it writes in the working folder, then removes it.</summary>
        static string Arquivo(string sTexto, Relatorio.enumTpPrint eModo, string sExtensao, Encoding oEncoding)
        {
            string sNome = "P016_" + Guid.NewGuid().ToString("N");
            try
            {
                Imprimir(sNome, sTexto, eModo);
                Assert.True(File.Exists(sNome + sExtensao));
                return File.ReadAllText(sNome + sExtensao, oEncoding);
            }
            finally
            {
                File.Delete(sNome + sExtensao);
            }
        }

        // Job: the TEF receipt printed without preview (SemPreview) goes straight to the printer
        // once its report is laid out. This machine has no printer, so the failure comes from the
        // printer and reaches the program's handler; a layout or data error would come first.
        [Fact]
        public void ComprovanteTefSemPreviewVaiDiretoParaAImpressora()
        {
            if (PrinterSettings.InstalledPrinters.Count > 0) return; // would print a real page

            List<string> lErros = Imprimir("Comprovante TEF", "REDE X\r\nVALOR 10,00\r\n", Relatorio.enumTpPrint.SemPreview);

            Assert.NotEmpty(lErros);
            Assert.All(lErros, s => Assert.Equal("Imprimir: " + new InvalidPrinterException(new PrinterSettings()).Message, s));
        }

        // Job: a report saved as PDF holds the receipt's lines, one a row, with PDF's special
        // characters escaped and accents kept.
        [Fact]
        public void RelatorioEmPdfTrazUmaLinhaDoTextoPorLinha()
        {
            string sPdf = Arquivo("CUPOM (VIA CLIENTE)\r\nAPROVAÇÃO 123\nFIM", Relatorio.enumTpPrint.PDF, ".pdf", Encoding.GetEncoding(28591));

            Assert.StartsWith("%PDF-", sPdf);
            Assert.Contains("(CUPOM \\(VIA CLIENTE\\)) Tj T*\n(APROVAÇÃO 123) Tj T*\n(FIM) Tj T*\n", sPdf);
        }

        // The text file keeps every line; header lines (CAB…) keep only what follows the first
        // "=", wherever they stand; "CAB" alone is not a header.
        [Fact]
        public void ArquivoTextoTrocaCabecalhosPeloValor()
        {
            string sTexto = Arquivo("CAB1=LOJA CENTRO\r\nITEM=1\r\nCAB2=A=B\r\nCAB\r\nCABECALHO", Relatorio.enumTpPrint.Arquivo, ".txt", Encoding.UTF8);

            Assert.Equal(new[] { "LOJA CENTRO", "ITEM=1", "A", "CAB", "" },
                         sTexto.Split(new[] { Environment.NewLine }, StringSplitOptions.None).Take(5).ToArray());
        }
    }
}
