/*
 * Shows a report viewer that renders either labels or a PLP from lists the caller assigns to the
 * public fields before the form loads. On load, the chosen report type decides the path. For the
 * A4 label sheet, the user first picks a starting position, and blank records pad the label list
 * to match. Each print method clears the viewer's data sources, then binds the lists and the
 * embedded .rdlc on a worker task, then refreshes on the UI thread. A progress message is shown
 * meanwhile. Minimize requests are intercepted rather than minimizing the form.
 */
using Auxiliares;
using Microsoft.Reporting.WinForms;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace clseCommerce.Forms
{
    public partial class FormRelatorios : Form
    {
        /// <summary>
        /// For both label values, the report resource name is built from the value's description,
        /// as "clseCommerce.Report.rpt" + description + ".rdlc".
        /// </summary>
        public enum Relatorios
        {
            Etiqueta = 0,
            Etiqueta_A4P_002x004 = 1,
            PLP = 2
        }

        /// <summary>
        /// Win32 WM_SYSCOMMAND message id and its SC_MINIMIZE command, matched in WndProc.
        /// </summary>
        private const int WmSyscommand = 0x0112;
        private const int ScMinimize = 0xF020;

        /// <summary>
        /// Picks the load path, so set it before showing the form.
        /// </summary>
        public Relatorios _enumRelatorio = Relatorios.Etiqueta_A4P_002x004;
        /// <summary>
        /// Read at load time; the A4 label path inserts blank entries into this same list.
        /// </summary>
        public List<clseCommerce.Report.clsDadosEtiqueta> _oDadosEtiqueta;
        public List<clseCommerce.Report.clsDadosPLP> _oDadosPLP;
        public List<clseCommerce.Report.Servicos> _oDadosPLPServicos;

        public FormRelatorios()
        {
            InitializeComponent();
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Relatórios";
            // Takes the designer size as the minimum before the form is maximized.
            this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);
            this.ControlBox = true;
            this.ShowInTaskbar = false;
            this.WindowState = FormWindowState.Maximized;
            this.rvRelatorio.Dock = DockStyle.Fill;
        }

        #region Overrides

        /// <summary>
        /// A minimize command calls MostrarDesktop and returns without reaching base.WndProc, so
        /// the form itself is never minimized; all other messages pass through.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case WmSyscommand:
                    switch (m.WParam.ToInt32())
                    {
                        case ScMinimize:
                            Auxiliares.Publicas.objAUX.MostrarDesktop();
                            return;
                    }

                    break;
            }

            base.WndProc(ref m);
        }

        #endregion Overrides

        private async void FormRelEtiqueta_Load(object sender, EventArgs e)
        {
            switch (this._enumRelatorio)
            {
                case Relatorios.Etiqueta:
                case Relatorios.Etiqueta_A4P_002x004:
                    {
                        // Plain Etiqueta skips the position dialog, so it always prints.
                        var result = System.Windows.Forms.DialogResult.OK;
                        if (this._enumRelatorio == Relatorios.Etiqueta_A4P_002x004)
                        {
                            FormEtiquetaInicio objFormEtiquetaInicio = new FormEtiquetaInicio();
                            result = objFormEtiquetaInicio.ShowDialog();
                            // Position 1 needs no padding; position 5, for example, inserts 4
                            // blank labels so the first real label lands in the fifth slot.
                            if (result == System.Windows.Forms.DialogResult.OK && objFormEtiquetaInicio._iPosicao != 1)
                            {
                                for (int i = 1; i < objFormEtiquetaInicio._iPosicao; i++)
                                {
                                    this._oDadosEtiqueta.Insert(0, new clseCommerce.Report.clsDadosEtiqueta());
                                }
                            }
                        }

                        if (result == System.Windows.Forms.DialogResult.OK)
                        {
                            await ImprimirEtiquetaAsync();
                        }
                        else
                        {
                            // Cancelling the position dialog closes the form without rendering.
                            Close();
                        }
                    }
                    break;

                case Relatorios.PLP:
                    await ImprimirPLPAsync();
                    break;
            }
        }

        private async Task ImprimirEtiquetaAsync()
        {
            clsMensagem oMSG = null;
            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Gerando Etiqueta !", 500, null);

                // The name must match the dataset name used in the .rdlc, the same one the
                // designer binds.
                ReportDataSource rds1 = new ReportDataSource("dsDadosEtiqueta", this._oDadosEtiqueta);

                // Runs on the UI thread before the worker, dropping the designer's binding source
                // so only the list just built is bound.
                this.rvRelatorio.LocalReport.DataSources.Clear();
                await Task.Run(() =>
                {
                    this.rvRelatorio.LocalReport.DataSources.Add(rds1);
                    this.rvRelatorio.LocalReport.EnableExternalImages = true;
                    this.rvRelatorio.LocalReport.ReportEmbeddedResource = "clseCommerce.Report.rpt" + clsEnum.ToDescriptionFromEnum(this._enumRelatorio) + ".rdlc";
                    // The report receives today's date as text in dd/MM/yyyy form.
                    this.rvRelatorio.LocalReport.SetParameters(new ReportParameter("sDataAtual", DateTime.Now.Date.ToString("dd/MM/yyyy"), true));
                });
                // Rendering happens only after the worker has set the data, resource and
                // parameters.
                this.rvRelatorio.RefreshReport();
                this.rvRelatorio.SetDisplayMode(DisplayMode.PrintLayout);
            }
            catch (Exception exc)
            {
                // Releases the progress message before the error box appears; the finally block
                // releases it again on every path.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
                MessageBox.Show(exc.Message);
            }
            finally
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }

        /// <summary>
        /// PLP binds two datasets, the main records and their services. It sets no date parameter
        /// and leaves the display mode unchanged.
        /// </summary>
        private async Task ImprimirPLPAsync()
        {
            clsMensagem oMSG = null;
            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Gerando PLP !", 500, null);

                ReportDataSource rds1 = new ReportDataSource("dsDadosPLP", this._oDadosPLP);
                ReportDataSource rds2 = new ReportDataSource("dsDadosPLPServicos", this._oDadosPLPServicos);

                this.rvRelatorio.LocalReport.DataSources.Clear();
                await Task.Run(() =>
                {
                    this.rvRelatorio.LocalReport.DataSources.Add(rds1);
                    this.rvRelatorio.LocalReport.DataSources.Add(rds2);
                    this.rvRelatorio.LocalReport.EnableExternalImages = true;
                    this.rvRelatorio.LocalReport.ReportEmbeddedResource = "clseCommerce.Report.rptPLP.rdlc";
                });
                this.rvRelatorio.RefreshReport();
            }
            catch (Exception exc)
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
                MessageBox.Show(exc.Message);
            }
            finally
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
    }
}
