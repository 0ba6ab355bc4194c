/*
 * Shows the PLPs returned for the current filter and prints the ones the user picks. On Load,
 * CarregarDadosAsync fills _dtDados on a pool thread. DesenharTela then builds a checkable
 * ListView with one row per PLP and one count column per distinct carrier code in _lsCorreiosCfg.
 * F12 turns each checked or selected row into a PLP report with issuer data, a barcode and
 * per-service counts, and shows it modally in FormRelatorios. F9, or any other close, goes through
 * F9Button_Click, and the _bClose flag decides whether FormClosing lets the form shut. The caller
 * must set _oAtivo, _lsCorreiosCfg and _oServicosFiltro before the form loads.
 */
using Auxiliares;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Linq;
using static clseCommerce.eCommerce;

namespace clseCommerce.Forms
{
    public partial class FormImprimirPLPs : Form
    {
        #region Variaveis Publicas  
        public eCommerce _oEcommerce;
        /// <summary>
        /// Active store entry: its data drives PegaPLPsParaImpressao, its Descricao decides whether
        /// rows are drawn, and oDadosCorreio.IdContrato goes into each report.
        /// </summary>
        public eCommerceAtivos _oAtivo;
        /// <summary>
        /// Carrier configs. Must be non-null by Load, because DesenharTela and F12 iterate it. Rows
        /// are matched by CodigoeCommerce, while columns are keyed and named by
        /// CodigoCorreios/NomeCorreios.
        /// </summary>
        public List<DadosTransportador> _lsCorreiosCfg = null;
        /// <summary>
        /// Filter handed unchanged to PegaPLPsParaImpressao on Load.
        /// </summary>
        public Classes.clsServicosFiltro _oServicosFiltro = null;
        #endregion

        #region Variaveis Privadas  

        /// <summary>
        /// PLP rows written by CarregarDados on a pool thread and read by DesenharTela afterwards.
        /// It is expected to carry ide_plp, dta_hra_fechamentoplp, ide_transportadora and qtd_plp.
        /// </summary>
        private DataTable _dtDados = null;
        /// <summary>
        /// Close permission. FormClosing cancels the close while this is false, so every intended
        /// exit path sets it to true before calling Close.
        /// </summary>
        private bool _bClose = false;

        #endregion

        public FormImprimirPLPs()
        {
            InitializeComponent();

            // KeyPreview lets FormImprimirPLPs_KeyDown see F9/F12 even when the ListView has
            // focus.
            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Imprimir PLPs";

            // The minimum size is taken from the designer size before the window is maximized, so
            // it can never be shrunk below the laid-out frame.
            this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);

            this.ControlBox = true;
            this.ShowInTaskbar = false;
            this.WindowState = FormWindowState.Maximized;

            // Default anchors by control type. A LinkLabel is also a Label, so it first gets Left
            // from the separate if, then Bottom|Right from the chain. The frame lines and buttons
            // are re-anchored explicitly below, overriding this loop.
            foreach (Control oControl in this.Controls)
            {
                if (oControl is Label)
                {
                    (oControl as Label).Anchor = AnchorStyles.Left;
                }
                if (oControl is LinkLabel)
                {
                    (oControl as LinkLabel).Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                }
                else if (oControl is TextBox)
                {
                    (oControl as TextBox).Anchor = AnchorStyles.Left | AnchorStyles.Right;
                }
                else if (oControl is Button)
                {
                    (oControl as Button).Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                }
                else if (oControl is ComboBox)
                {
                    (oControl as ComboBox).Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }

            this.lblTopLine.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            this.lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            this.lblMiddleLineBottom.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblBottomLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            this.listViewPLPs.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            // With only Bottom set, the buttons stay at the bottom and move horizontally in
            // proportion to width changes instead of sticking to a side.
            this.F9Button.Anchor = AnchorStyles.Bottom;
            this.F12Button.Anchor = AnchorStyles.Bottom;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                var Params = base.CreateParams;
                // ORs an extra window-class style bit into the parameters the base Form would
                // create the window with.
                Params.ClassStyle = Params.ClassStyle | 0x200;
                return Params;
            }
        }
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                // The minimize system command is intercepted. Returning before base.WndProc means
                // the form itself is not minimized; MostrarDesktop runs instead. All other
                // messages fall through to the base handler.
                case 0x112:  // WM_SYSCOMMAND
                    int command = m.WParam.ToInt32();
                    if (command == 0xf020) // SC_MINIMIZE
                    {
                        Auxiliares.Publicas.objAUX.MostrarDesktop();
                        return;
                    }
                    break;
            }
            base.WndProc(ref m);
        }

        #region "TASKS"

        /// <summary>
        /// Loads _dtDados for the given filter on a pool thread while a clsMensagem window is
        /// shown. The finally releases the window and awaits its task even on failure, so it is
        /// always torn down.
        /// </summary>
        private async Task CarregarDados(Classes.clsServicosFiltro oSF)
        {
            clsMensagem oMSG = null;
            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Aguarde !");

                await Task.Run(() => { System.Threading.Thread.Sleep(100); });

                await Task.Run(() =>
                {
                    oMSG.Display("Verificando PLPs !");
                    this._dtDados = Classes.clsPublicas.PegaPLPsParaImpressao(_oAtivo, oSF);
                });
            }
            catch (Exception ex)
            {
                // Only the message survives the rethrow. After CarregarDadosAsync wraps it again,
                // the text reads "CarregarDadosAsync: \nCarregarDados: \n<original>".
                throw new Exception("CarregarDados: \n" + ex.Message);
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
        /// Returns true only when at least one PLP row came back. A null or empty table yields
        /// false rather than an exception.
        /// </summary>
        private async Task<bool> CarregarDadosAsync(Classes.clsServicosFiltro oSF)
        {
            try
            {
                await CarregarDados(oSF);
            }
            catch (Exception ep)
            {
                throw new Exception("CarregarDadosAsync: \n" + ep.Message);
            }

            return ((_dtDados != null) && (_dtDados.Rows.Count > 0));
        }

        /// <summary>
        /// Rebuilds the ListView from _oAtivo, _lsCorreiosCfg and _dtDados. Columns are always
        /// rebuilt, but rows are filled only for the Correios or SmartEnvios store. Row work runs
        /// on a pool thread, so every ListView touch inside it is marshalled with Invoke.
        /// </summary>
        private async Task DesenharTela()
        {
            int iPos;

            // BeginUpdate/EndUpdate run on the UI thread around the whole rebuild. EndUpdate sits
            // in the finally so drawing resumes even if filling fails.
            this.listViewPLPs.BeginUpdate();

            clsMensagem oMSG = null;
            try
            {
                #region "ListView PLP"

                this.listViewPLPs.Clear();
                this.listViewPLPs.View = View.Details;
                this.listViewPLPs.LabelEdit = false;
                this.listViewPLPs.AllowColumnReorder = true;
                this.listViewPLPs.CheckBoxes = true;
                this.listViewPLPs.FullRowSelect = true;
                this.listViewPLPs.GridLines = true;

                this.listViewPLPs.Columns.Add(new ColumnHeader { Text = "PLPs", Name = "ide_plp", Width = 100, TextAlign = HorizontalAlignment.Left });
                this.listViewPLPs.Columns.Add(new ColumnHeader { Text = "Dt Fechamento", Name = "dta_hra_fechamentoplp", Width = 150, TextAlign = HorizontalAlignment.Center });

                // Template for a new row, holding one string per column. It starts with PLP number
                // and closing date and gets one blank per carrier column added below. New items
                // therefore have a subitem at every column index that is written later.
                var lstLV = new List<string>();
                lstLV.Add("");
                lstLV.Add("");

                // Adds one column per distinct CodigoCorreios. A config whose code already has a
                // column is skipped, so duplicate codes share one column and one template slot.
                foreach (var oDeclTrans in _lsCorreiosCfg)
                {
                    iPos = -1;
                    for (int i = 0; i <= this.listViewPLPs.Columns.Count - 1; i++)
                    {
                        if (this.listViewPLPs.Columns[i].Name == "dsc_transportadora_" + oDeclTrans.CodigoCorreios)
                        {
                            iPos = i;
                            break;
                        }
                    }
                    if (iPos < 0)
                    {
                        lstLV.Add("");
                        this.listViewPLPs.Columns.Add(new ColumnHeader { Text = oDeclTrans.NomeCorreios, Name = "dsc_transportadora_" + oDeclTrans.CodigoCorreios, Width = 210, TextAlign = HorizontalAlignment.Center });
                    }
                }

                if ((this._dtDados.Rows != null) && (this._dtDados.Rows.Count > 0))
                {
                    // Descricao must parse to a Publicas.enumeCommerce value; other store types
                    // end with column headers and no rows.
                    var oAtivo = clsEnum.ToEnumFromString<Publicas.enumeCommerce>(this._oAtivo.Descricao);
                    if (oAtivo == Publicas.enumeCommerce.enuCorreios || oAtivo == Publicas.enumeCommerce.enuSmartEnvios)
                    {

                        oMSG = new clsMensagem();
                        oMSG.Mensagem("Aguarde !");

                        await Task.Run(() => { System.Threading.Thread.Sleep(100); });

                        await Task.Run(() =>
                        {
                            oMSG.Display("Verificando PLPs !");
                            // Rows for the same ide_plp merge into one ListView item, each filling
                            // its own carrier column. For example, with configs [X (eCommerce
                            // "10"), Y (eCommerce "20")], rows (55, "20", qty 3) and (55, "10",
                            // qty 1) give one item "55" with Y = 3 and X = 1. Rows whose
                            // ide_transportadora matches no config are ignored.
                            foreach (DataRow oRow in this._dtDados.Rows)
                            {
                                var sIdeTransportadora = oRow["ide_transportadora"].ToString();
                                iPos = this._lsCorreiosCfg.FindIndex(oItem => oItem.CodigoeCommerce == sIdeTransportadora);
                                if (iPos > -1)
                                {
                                    ListViewItem oItemFind = null;
                                    // Only the first two template slots are overwritten. The
                                    // carrier slots stay blank because qtd_plp is written into the
                                    // item afterwards, cell by cell.
                                    lstLV[0] = oRow["ide_plp"].ToString();
                                    lstLV[1] = oRow["dta_hra_fechamentoplp"].ToString();

                                    this.Invoke(new MethodInvoker(delegate ()
                                    {
                                        // Lookup by item text, which is the PLP number in column
                                        // 0.
                                        oItemFind = this.listViewPLPs.Items.Cast<ListViewItem>().FirstOrDefault(oItem => (oItem.Text == oRow["ide_plp"].ToString()));
                                    }));

                                    if (oItemFind == null)
                                    {
                                        this.Invoke(new MethodInvoker(delegate ()
                                        {

                                            this.listViewPLPs.Items.Add(new ListViewItem(lstLV.ToArray()));
                                            oItemFind = this.listViewPLPs.Items[this.listViewPLPs.Items.Count - 1];
                                        }));
                                    }
                                    if (oItemFind != null)
                                    {
                                        this.Invoke(new MethodInvoker(delegate ()
                                        {
                                            // When several configs share a CodigoEcommerce,
                                            // FindIndex takes the first, and that config's
                                            // CodigoCorreios picks the column.
                                            oItemFind.SubItems[this.listViewPLPs.Columns["dsc_transportadora_" + this._lsCorreiosCfg[iPos].CodigoCorreios].Index].Text = oRow["qtd_plp"].ToString();
                                        }));
                                    }
                                }
                            }
                        });
                    }
                }
                #endregion
            }
            catch (Exception) { throw; }
            finally
            {
                this.listViewPLPs.EndUpdate();

                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
        /// <summary>
        /// Returns the checked items, or if none are checked the selected items, or null when
        /// neither exists. It runs inside Invoke, so it can be called from any thread.
        /// </summary>
        private IEnumerable<ListViewItem> GetSelectedItens()
        {

            IEnumerable<ListViewItem> oResult = null;

            this.Invoke(new MethodInvoker(delegate ()
            {
                // OfType never returns null, so the effective test below is the count; an empty
                // checked set falls back to the selection.
                oResult = this.listViewPLPs.CheckedItems.OfType<ListViewItem>();
                if (oResult != null && oResult.Count() < 1)
                {
                    oResult = null;
                    if (this.listViewPLPs.SelectedItems.Count > 0)
                    {
                        oResult = this.listViewPLPs.SelectedItems.OfType<ListViewItem>();
                    }
                }
            }));

            return oResult;
        }

        /// <summary>
        /// Encodes the image as BMP bytes for the report fields. A null image gives null instead of
        /// an empty array.
        /// </summary>
        private byte[] ImageToByteArray(Image imgFigura)
        {
            byte[] oBytes = null;
            if (imgFigura != null)
            {
                using (MemoryStream stream = new MemoryStream())
                {
                    imgFigura.Save(stream, System.Drawing.Imaging.ImageFormat.Bmp);
                    oBytes = stream.ToArray();
                }
            }
            return oBytes;
        }
        /// <summary>
        /// Returns the file's bytes, or null when the path does not exist.
        /// </summary>
        private byte[] FileImageToByteArray(string sFile)
        {
            byte[] oBytes = null;
            if (File.Exists(sFile))
            {
                oBytes = File.ReadAllBytes(sFile);
            }
            return oBytes;
        }

        #endregion "TASKS"

        #region Eventos

        /// <summary>
        /// Closing path shared by the button, the F9 key and FormClosing. The Enabled check makes
        /// it a no-op while F12 has the buttons disabled, which is how closing is blocked during
        /// printing.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.F9Button.Enabled)
                {
                    this.F9Button.Enabled = false;
                    this.F12Button.Enabled = false;

                    // Set before Close so FormClosing sees permission and does not cancel.
                    this._bClose = true;
                    this.Close();
                }
            }
            catch (Exception oException)
            {
                MessageBox.Show(this, oException.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Buttons are re-enabled only on failure; on success the form is closing.
                this.F9Button.Enabled = true;
                this.F12Button.Enabled = true;
            }
        }
        /// <summary>
        /// Prints every chosen PLP in turn, each as a modal FormRelatorios. Both buttons are
        /// disabled for the whole run, which stops re-entry through clicks, keys or close, and the
        /// finally re-enables them whatever happens.
        /// </summary>
        private async void F12Button_Click(object sender, EventArgs e)
        {
            clsMensagem oMSG = null;
            clsBarrasQrCode.BarrasQrCode oQrCode = new clsBarrasQrCode.BarrasQrCode();
            string sCampo;
            try
            {
                if (this.F12Button.Enabled)
                {
                    this.F9Button.Enabled = false;
                    this.F12Button.Enabled = false;

                    // A null result means nothing is checked or selected, which leads to the
                    // prompt in the else branch.
                    IEnumerable<ListViewItem> oIListView = this.GetSelectedItens();
                    if (oIListView != null)
                    {
                        oMSG = new clsMensagem();
                        oMSG.Mensagem("Aguarde !");

                        await Task.Run(() => { System.Threading.Thread.Sleep(100); });

                        string sFone;
                        int iDDD;
                        int iPos;

                        foreach (ListViewItem oItemListView in oIListView)
                        {

                            oMSG.Display("Preparando PLP para Impressão\n" + oItemListView.SubItems[listViewPLPs.Columns["ide_plp"].Index].Text);

                            // The issuer phone is rebuilt for every PLP from the company row
                            // drEmpresa. It uses the same sFone variable that is later reused for
                            // the carrier counts.
                            sFone = Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["nro_ddd"], "").ToString().Trim();
                            iDDD = Auxiliares.Publicas.objAUX.IXROVELStrToInt(sFone);

                            FormRelatorios oRel = new FormRelatorios();
                            oRel.Text = "PLP";
                            oRel._enumRelatorio = FormRelatorios.Relatorios.PLP;

                            oRel._oDadosPLP = new System.Collections.Generic.List<clseCommerce.Report.clsDadosPLP>();
                            oRel._oDadosPLPServicos = new System.Collections.Generic.List<clseCommerce.Report.Servicos>();

                            oRel._oDadosPLP.Add(new clseCommerce.Report.clsDadosPLP());

                            oRel._oDadosPLP[0].Contrato = _oAtivo.oDadosCorreio.IdContrato;
                            oRel._oDadosPLP[0].NrPLP = oItemListView.SubItems[listViewPLPs.Columns["ide_plp"].Index].Text;

                            oRel._oDadosPLP[0].EmitNome = Auxiliares.Publicas.drEmpresa["dsc_razao_social"].ToString();
                            // With nro_ddd "11" this gives "(11) " + nro_telefone, and "5" becomes
                            // "(05) ". When the parsed DDD is zero or less, only the number is
                            // used.
                            oRel._oDadosPLP[0].EmitFone = (iDDD <= 0 ? "" : "(" + iDDD.ToString().PadLeft(2, '0') + ") ") + Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["nro_telefone"], "").ToString().Trim();
                            oRel._oDadosPLP[0].EmitEMail = Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["dsc_email"], "").ToString().Trim();

                            oRel._oDadosPLP[0].imgIconeCorreios = ImageToByteArray(clseCommerce.Properties.Resources.logo_correios_1);
                            // The barcode image is built from the PLP number with Barras128 and
                            // then converted to BMP bytes.
                            oRel._oDadosPLP[0].BarrasPLP = ImageToByteArray(oQrCode.Barras128(oRel._oDadosPLP[0].NrPLP, 50));

                            oRel._oDadosPLP[0].dta_hra_fechamentoplp = oItemListView.SubItems[listViewPLPs.Columns["dta_hra_fechamentoplp"].Index].Text;

                            // Configs are scanned in order, and every one whose count parses
                            // above zero is added, so the report lists each service of the
                            // PLP. A cell that fails to parse leaves iPos at 0 and is skipped.
                            foreach (var oDeclTrans in _lsCorreiosCfg)
                            {
                                iPos = -1;
                                sCampo = "dsc_transportadora_" + oDeclTrans.CodigoCorreios;
                                sFone = oItemListView.SubItems[listViewPLPs.Columns[sCampo].Index].Text;
                                int.TryParse(sFone, out iPos);
                                if (iPos > 0)
                                {
                                    oRel._oDadosPLPServicos.Add(new clseCommerce.Report.Servicos(iPos, oDeclTrans.NomeCorreios));
                                }
                            }

                            oMSG.Display("Enviando PLP para Impressão\n" + oItemListView.SubItems[listViewPLPs.Columns["ide_plp"].Index].Text);

                            // The modal dialog blocks the loop, so the next PLP's report opens
                            // only after the previous one is closed.
                            oRel.ShowDialog();
                            oRel.Dispose();
                        }
                    }
                    else
                    {
                        MessageBox.Show("Selecione PLP para Impressão !");
                    }
                }
            }
            catch (Exception oException)
            {
                MessageBox.Show(this, oException.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                this.F9Button.Enabled = true;
                this.F12Button.Enabled = true;

                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
        /// <summary>
        /// Any close not cleared by _bClose, such as the title-bar button, is routed through the F9
        /// logic. If F9 is currently disabled, _bClose stays false and the close is cancelled.
        /// </summary>
        private void FormImprimirPLPs_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!this._bClose)
            {
                this.F9Button_Click(null, new EventArgs());
                e.Cancel = !this._bClose;
            }
        }
        /// <summary>
        /// Only unmodified F9/F12 are handled; with Ctrl, Alt or Shift held the keys are ignored
        /// here.
        /// </summary>
        private void FormImprimirPLPs_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Modifiers == 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.F9:
                        this.F9Button_Click(sender, e);
                        break;
                    case Keys.F12:
                        this.F12Button_Click(sender, e);
                        break;
                }
            }
        }
        /// <summary>
        /// Loads and then draws. Any failure in either step is shown, and the form closes with
        /// _bClose set so FormClosing does not cancel it.
        /// </summary>
        private async void FormImprimirPLPs_Load(object sender, EventArgs e)
        {
            _bClose = false;

            try
            {
                bool bResult = await CarregarDadosAsync(_oServicosFiltro);

                await this.DesenharTela();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "FormImprimirPLPs_Load: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
                _bClose = true;
                this.Close();
            }
        }

        #endregion Eventos           
    }
}
