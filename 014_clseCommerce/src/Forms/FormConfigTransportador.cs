/*
 * Shows a dialog for mapping shop carrier services to postal service entries and symbol images in
 * a grid, and saves that mapping. Before the form loads, callers set _oEcommerce, _sCodEcomm and
 * the two carrier lists. Load calls DesenharTela, which builds the columns for the current shop
 * code, reads stored settings through DadosConfiguracaoTransportadoras with "R", fills the rows
 * and keeps a text snapshot of the grid in _sGuardaDados. F12 runs GravarDados, which saves only
 * when the grid differs from the snapshot. F9, and any other close, ask before dropping unsaved
 * changes.
 */
using Auxiliares;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using static Auxiliares.Publicas;

namespace clseCommerce.Forms
{
    public class FormConfigTransportador : Form
    {
        /// <summary>
        /// Passed to every DadosConfiguracaoTransportadoras call and used by ValoresDefault.
        /// </summary>
        public eCommerce _oEcommerce;
        //Dados para combo de escolha
        public List<eCommerce.DadosTransportador> _oDadosTransportador;
        //Dados para alterar
        public List<eCommerce.DadosTransportador> _oDadosTransportadorEcomm;
        /// <summary>
        /// Chooses both the grid layout in DesenharTela and how GravarDados builds records. It
        /// defaults to Entretela.
        /// </summary>
        public Auxiliares.Publicas.enumeCommerce _sCodEcomm = Auxiliares.Publicas.enumeCommerce.Entretela;

        /// <summary>
        /// Set to true only when closing has been confirmed through F9 or after a failed Load.
        /// FormClosing cancels any close while it is false.
        /// </summary>
        private bool _bClose;
        /// <summary>
        /// Grid snapshot from MontaDadosString, taken after drawing and after each save. Comparing
        /// it with a fresh snapshot tells whether the user has unsaved edits.
        /// </summary>
        private string _sGuardaDados;

        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Label lblMiddleLineBottom;
        internal System.Windows.Forms.Label lblBottomLine;
        internal System.Windows.Forms.Label lblTopLine;
        internal System.Windows.Forms.Label lblRightLine;
        internal System.Windows.Forms.Label lblLeftLine;
        internal System.Windows.Forms.Button F12Button;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.DataGridView dgvTransportador;
        /// <summary>
        /// DesenharTela adds four images here, and ComboBox_DrawItem draws image k-1 next to
        /// image-combo item k.
        /// </summary>
        private System.Windows.Forms.ImageList imageList1;

        public FormConfigTransportador()
        {
            // The minimum size below is read after InitializeComponent, so the form cannot shrink
            // below its designer size.
            InitializeComponent();

            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;

            this.Text = "Configurar eCommerce - Transportador";
            this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);
            this.ControlBox = true;
            this.ShowInTaskbar = false;

            // Applies a default anchor to each top-level control by type. The frame labels and the
            // two buttons then get their own anchors below, which replace what this loop gave
            // them.
            foreach (Control oControl in this.Controls)
            {
                if (oControl is Label)
                {
                    (oControl as Label).Anchor = (AnchorStyles.Left);
                }
                else if (oControl is TextBox)
                {
                    (oControl as TextBox).Anchor = (AnchorStyles.Left | AnchorStyles.Right);
                }
                else if (oControl is Button)
                {
                    (oControl as Button).Anchor = (AnchorStyles.Left | AnchorStyles.Top);
                }
                else if (oControl is ComboBox)
                {
                    (oControl as ComboBox).Anchor = (AnchorStyles.Left | AnchorStyles.Top | AnchorStyles.Right);
                }
            }

            lblTopLine.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            lblLeftLine.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Bottom);
            lblRightLine.Anchor = (AnchorStyles.Top | AnchorStyles.Right | AnchorStyles.Bottom);
            lblMiddleLineBottom.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            lblBottomLine.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);

            F9Button.Anchor = (AnchorStyles.Bottom);
            F12Button.Anchor = (AnchorStyles.Bottom);

        }

        /// <summary>
        /// Adds the CS_NOCLOSE window class style (0x200), which disables the Close item of the
        /// window menu. Closing can still start in other ways, and FormClosing handles those.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                const int CS_NOCLOSE = 0x200;
                var cp = base.CreateParams;
                cp.ClassStyle |= CS_NOCLOSE;
                return cp;
            }
        }

        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 0x112:                   // Quando minimizar                       
                    // WM_SYSCOMMAND with SC_MINIMIZE calls MostrarDesktop and returns early.
                    // Because base.WndProc is skipped, the default minimize never happens.
                    if (m.WParam.ToInt32() == 0xF020)
                    {
                        Auxiliares.Publicas.objAUX.MostrarDesktop();
                        return;
                    }
                    break;
            }
            base.WndProc(ref m);
        }

        private void DesenharTela(bool bExibir)
        {
            // Columns and rows are cleared first so every draw starts from an empty grid. With
            // AllowUserToAddRows off, Rows.Count counts data rows only.
            dgvTransportador.Columns.Clear();
            dgvTransportador.Rows.Clear();
            dgvTransportador.RowHeadersVisible = false;
            dgvTransportador.AllowUserToAddRows = false;

            switch (_sCodEcomm)
            {
                case Publicas.enumeCommerce.Entretela:
                    #region eCommerce.Entretela
                    // Builds four columns: Id and Nome, read-only, from _oDadosTransportadorEcomm;
                    // an editable SIGEP combo listing the postal service names; and an editable
                    // symbol-image combo.
                    var Custom = new DataGridViewComboBoxColumn();
                    var CustomImagem = new DataGridViewComboBoxColumn();
                    int iDgvRows = -1;
                    DataTable oDados = null;

                    // Stored settings are read once here and then searched row by row with
                    // FindDadosConfiguracao.
                    oDados = clseCommerce.Classes.clsPublicas.DadosConfiguracaoTransportadoras(_sCodEcomm.ToString(), null, "R", _oEcommerce);
                    // Inserts an entry with code "999999" and empty names at the front of the
                    // caller's own list. This makes the first SIGEP item an empty choice.
                    _oDadosTransportador.Insert(0, new eCommerce.DadosTransportador("999999", "", 0, "", "", ""));

                    // ComboBox_DrawItem pairs combo item k (k ≥ 1) with image k-1. These four adds
                    // must therefore follow the order of the enumSimbolosCorreios values that come
                    // after the blank item. Changing either order breaks the pairing.
                    imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_pac);
                    imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_sedex_hoje_10_12);
                    imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_sedex);
                    imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_pac_mini);

                    Custom.HeaderText = "SIGEP";
                    Custom.Name = "cmbGrupo";

                    foreach (eCommerce.DadosTransportador odt in this._oDadosTransportador)
                    {
                        Custom.Items.Add(odt.NomeCorreios);
                    }

                    CustomImagem.HeaderText = "Imagem";
                    CustomImagem.Name = "cmbGrupoImagem";
                    // The blank first item stands for no symbol. ComboBox_DrawItem draws no image
                    // for it.
                    CustomImagem.Items.Add("");
                    foreach (clseCommerce.Classes.clsPublicas.enumSimbolosCorreios oTipoSimbolo in Enum.GetValues(typeof(clseCommerce.Classes.clsPublicas.enumSimbolosCorreios)))
                    {
                        CustomImagem.Items.Add(oTipoSimbolo.ToDescriptionFromEnum());
                    }
                    // The drop-down is wider than the 100-pixel column so the icon and the
                    // description fit.
                    CustomImagem.DropDownWidth = 180;

                    dgvTransportador.Columns.Add("Codigo", "Id");
                    dgvTransportador.Columns.Add("Descricao", "Nome");
                    dgvTransportador.Columns.Add(Custom);
                    dgvTransportador.Columns.Add(CustomImagem);

                    dgvTransportador.Columns["Codigo"].ReadOnly = true;
                    dgvTransportador.Columns["Codigo"].Width = (72);

                    dgvTransportador.Columns["Descricao"].ReadOnly = true;
                    dgvTransportador.Columns["Descricao"].Width = (125);

                    dgvTransportador.Columns["cmbGrupo"].ReadOnly = false;
                    dgvTransportador.Columns["cmbGrupo"].Width = (220);

                    dgvTransportador.Columns["cmbGrupoImagem"].ReadOnly = false;
                    dgvTransportador.Columns["cmbGrupoImagem"].Width = (100);

                    dgvTransportador.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells;
                    dgvTransportador.DefaultCellStyle.WrapMode = DataGridViewTriState.True;

                    // iDgvRows is 0 after the clear, so one row is added per carrier entry. For
                    // example, 3 entries run i from 0 to 2 and add 3 rows.
                    iDgvRows = dgvTransportador.Rows.Count;
                    for (int i = 0; i <= _oDadosTransportadorEcomm.Count - 1 - iDgvRows; i++)
                    {
                        dgvTransportador.Rows.Add();
                    }

                    int iIndex;
                    ComboBox cmbCombo;
                    string sDescricao;

                    iIndex = -1;
                    // To set a combo cell's value, the loop makes the cell current and calls
                    // BeginEdit so EditingControl is the ComboBox. It sets SelectedIndex there,
                    // and EndEdit writes the choice back into the cell.
                    for (int i = 0; i <= _oDadosTransportadorEcomm.Count - 1 - iDgvRows; i++)
                    {
                        dgvTransportador.Rows[i].Cells["Codigo"].Value = _oDadosTransportadorEcomm[i].CodigoeCommerce;
                        dgvTransportador.Rows[i].Cells["Descricao"].Value = _oDadosTransportadorEcomm[i].NomeeCommerce;

                        dgvTransportador.CurrentCell = dgvTransportador.Rows[i].Cells["cmbGrupo"];
                        dgvTransportador.BeginEdit(true);
                        cmbCombo = (ComboBox)dgvTransportador.EditingControl;

                        if (cmbCombo != null)
                        {
                            // Looks up the stored setting under section "<code>_TRANSPORTADORAS"
                            // and key "ECOMM_CODSERV_<carrier Id>", with type "1" and an empty
                            // terminal. The value goes through RetString with "-" and 1, and the
                            // result is matched against CodigoCorreios.
                            sDescricao = this.FindDadosConfiguracao(oDados, _sCodEcomm.ToString() + "_TRANSPORTADORAS", "ECOMM_CODSERV_" + _oDadosTransportadorEcomm[i].CodigoeCommerce, 1.ToString(), "");
                            sDescricao = Publicas.objSTR.RetString(sDescricao, "-", 1);
                            iIndex = _oDadosTransportador.FindIndex(x => x.CodigoCorreios == sDescricao);
                            if (iIndex > -1)
                            {
                                // The postal entry found by code is turned into a combo index by
                                // its exact name. If names repeat, the first matching item wins.
                                iIndex = cmbCombo.FindStringExact(_oDadosTransportador[iIndex].NomeCorreios);
                                if (iIndex < 0)
                                {
                                    iIndex = -1;
                                }
                            }
                            // An index of -1 clears the selection when nothing is stored or
                            // nothing matches.
                            cmbCombo.SelectedIndex = iIndex;
                        }

                        dgvTransportador.CurrentCell = dgvTransportador.Rows[i].Cells["cmbGrupoImagem"];
                        dgvTransportador.BeginEdit(true);
                        cmbCombo = (ComboBox)dgvTransportador.EditingControl;

                        if (cmbCombo != null)
                        {
                            // The symbol is stored as the description text itself, so it is
                            // matched exactly against the combo items.
                            sDescricao = this.FindDadosConfiguracao(oDados, _sCodEcomm.ToString() + "_TRANSPORTADORAS", "ECOMM_IMGSIMBOLO_" + _oDadosTransportadorEcomm[i].CodigoeCommerce, 1.ToString(), "");
                            iIndex = cmbCombo.FindStringExact(sDescricao);
                            if (iIndex < 0)
                            {
                                iIndex = -1;
                            }
                            cmbCombo.SelectedIndex = iIndex;
                        }

                        dgvTransportador.EndEdit();
                    }

                    // This needs at least one row. With an empty list it throws, and Load's catch
                    // then closes the form.
                    dgvTransportador.CurrentCell = dgvTransportador.Rows[0].Cells[0];
                    #endregion
                    break;
                default:
                    // Other shop codes build the grid only when _oDadosTransportadorEcomm is null;
                    // otherwise the grid stays without columns. Rows come straight from
                    // _oDadosTransportador, which gets no blank entry here. Keys use
                    // CodigoCorreios.
                    if (_oDadosTransportadorEcomm == null)
                    {
                        Custom = new DataGridViewComboBoxColumn();
                        CustomImagem = new DataGridViewComboBoxColumn();
                        iDgvRows = -1;
                        oDados = null;

                        oDados = clseCommerce.Classes.clsPublicas.DadosConfiguracaoTransportadoras(_sCodEcomm.ToString(), null, "R", _oEcommerce);

                        imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_pac);
                        imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_sedex_hoje_10_12);
                        imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_sedex);
                        imageList1.Images.Add(clseCommerce.Properties.Resources.correios_simbolos_pac_mini);

                        Custom.HeaderText = "SIGEP";
                        Custom.Name = "cmbGrupo";

                        CustomImagem.HeaderText = "Imagem";
                        CustomImagem.Name = "cmbGrupoImagem";
                        CustomImagem.Items.Add("");
                        foreach (clseCommerce.Classes.clsPublicas.enumSimbolosCorreios oTipoSimbolo in Enum.GetValues(typeof(clseCommerce.Classes.clsPublicas.enumSimbolosCorreios)))
                        {
                            CustomImagem.Items.Add(oTipoSimbolo.ToDescriptionFromEnum());
                        }
                        CustomImagem.DropDownWidth = 180;

                        dgvTransportador.Columns.Add("Codigo", "Id");
                        dgvTransportador.Columns.Add("Descricao", "Nome");
                        dgvTransportador.Columns.Add(Custom);
                        dgvTransportador.Columns.Add(CustomImagem);

                        dgvTransportador.Columns["Codigo"].ReadOnly = true;
                        dgvTransportador.Columns["Codigo"].Width = (72);

                        dgvTransportador.Columns["Descricao"].ReadOnly = true;
                        dgvTransportador.Columns["Descricao"].Width = (250);

                        // The SIGEP column is hidden but kept. MontaDadosString reads it, and
                        // ComboBox_DrawItem relies on the image column staying at index 3.
                        dgvTransportador.Columns["cmbGrupo"].Visible = false;

                        dgvTransportador.Columns["cmbGrupoImagem"].ReadOnly = false;
                        dgvTransportador.Columns["cmbGrupoImagem"].Width = (170);

                        dgvTransportador.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells;
                        dgvTransportador.DefaultCellStyle.WrapMode = DataGridViewTriState.True;

                        iDgvRows = dgvTransportador.Rows.Count;
                        for (int i = 0; i <= _oDadosTransportador.Count - 1 - iDgvRows; i++)
                        {
                            dgvTransportador.Rows.Add();
                        }

                        iIndex = -1;
                        for (int i = 0; i <= _oDadosTransportador.Count - 1 - iDgvRows; i++)
                        {
                            dgvTransportador.Rows[i].Cells["Codigo"].Value = _oDadosTransportador[i].CodigoCorreios;
                            dgvTransportador.Rows[i].Cells["Descricao"].Value = _oDadosTransportador[i].NomeCorreios;

                            dgvTransportador.CurrentCell = dgvTransportador.Rows[i].Cells["cmbGrupoImagem"];
                            dgvTransportador.BeginEdit(true);
                            cmbCombo = (ComboBox)dgvTransportador.EditingControl;

                            if (cmbCombo != null)
                            {
                                sDescricao = this.FindDadosConfiguracao(oDados, _sCodEcomm.ToString() + "_TRANSPORTADORAS", "ECOMM_IMGSIMBOLO_" + _oDadosTransportador[i].CodigoCorreios, 1.ToString(), "");
                                iIndex = cmbCombo.FindStringExact(sDescricao);
                                if (iIndex < 0)
                                {
                                    iIndex = -1;
                                }
                                cmbCombo.SelectedIndex = iIndex;
                            }
                            dgvTransportador.EndEdit();
                        }
                        // Same rule as the other branch: an empty list makes Rows[0] throw.
                        dgvTransportador.CurrentCell = dgvTransportador.Rows[0].Cells[0];
                    }
                    break;
            }

            // The snapshot is taken after every combo has been set, so the loaded values do not
            // count as user changes.
            this._sGuardaDados = this.MontaDadosString();
        }

        /// <summary>
        /// Commits any open cell edit, then saves only if the grid text differs from _sGuardaDados.
        /// The save runs on a worker thread. It first calls DadosConfiguracaoTransportadoras with
        /// "D", then builds records and calls it with "W" only when at least one record exists. For
        /// shop codes other than Entretela and Avanti, only the "D" call runs.
        /// </summary>
        private async Task GravarDados()
        {
            Auxiliares.clsMensagem oMSG = null;

            try
            {
                // Without EndEdit, a combo choice still open in the editor would be missing from
                // the comparison.
                dgvTransportador.EndEdit();
                if (this._sGuardaDados != this.MontaDadosString())
                {
                    oMSG = new Auxiliares.clsMensagem();
                    oMSG.Mensagem("Gravando Dados Transportadoras !");
                    string sDadosGravados = this.MontaDadosString();

                    await Task.Run(() =>
                    {
                        clseCommerce.Classes.clsPublicas.DadosConfiguracaoTransportadoras(_sCodEcomm.ToString(), null, "D", _oEcommerce);

                        switch (_sCodEcomm)
                        {
                            case Publicas.enumeCommerce.Entretela:
                                #region eCommerce.Entretela
                                string sDescricao;
                                List<eCommerce.DadosTransportador> oDados = null;

                                oDados = new List<eCommerce.DadosTransportador>();
                                // Grid cells are read through Invoke because the controls belong
                                // to the UI thread, while this code runs inside Task.Run.
                                this.Invoke((Action)(() =>
                                {
                                foreach (DataGridViewRow orow in dgvTransportador.Rows)
                                {
                                    // Rows with an empty SIGEP choice are skipped; this includes
                                    // the blank first item. The chosen name is then matched back
                                    // to its postal entry by NomeCorreios.
                                    sDescricao = (orow.Cells["cmbGrupo"].Value == null ? "" : orow.Cells["cmbGrupo"].Value.ToString());
                                    if (sDescricao != string.Empty)
                                    {
                                        int iIndex;
                                        iIndex = _oDadosTransportador.FindIndex(odt => odt.NomeCorreios == sDescricao);
                                        if (iIndex > -1)
                                        {
                                            // The record combines the postal code, service id and
                                            // name with the row's own Id, Nome and symbol text.
                                            oDados.Add(new eCommerce.DadosTransportador(_oDadosTransportador[iIndex].CodigoCorreios, orow.Cells["Codigo"].Value.ToString(), _oDadosTransportador[iIndex].idServicoCorreios, Publicas.objAUX.GetValueNothing(orow.Cells["cmbGrupoImagem"].Value, "").ToString(), _oDadosTransportador[iIndex].NomeCorreios, orow.Cells["Descricao"].Value.ToString()));
                                        }
                                    }
                                }
                                sDadosGravados = this.MontaDadosString();
                                }));

                                if (oDados != null && oDados.Count() > 0)
                                {
                                    clseCommerce.Classes.clsPublicas.DadosConfiguracaoTransportadoras(_sCodEcomm.ToString(), oDados, "W", _oEcommerce);
                                }
                                #endregion
                                break;
                            case Publicas.enumeCommerce.Avanti:
                                oDados = new List<eCommerce.DadosTransportador>();
                                this.Invoke((Action)(() =>
                                {
                                foreach (DataGridViewRow orow in dgvTransportador.Rows)
                                {
                                    // Only rows that have a symbol chosen are saved. Each one is
                                    // matched to its postal entry by the row's Id, and both the
                                    // code and name pairs are taken from that entry.
                                    sDescricao = Publicas.objAUX.GetValueNothing(orow.Cells["cmbGrupoImagem"].Value, "").ToString().Trim();
                                    if (sDescricao != string.Empty)
                                    {
                                        sDescricao = (orow.Cells["Codigo"].Value == null ? "" : orow.Cells["Codigo"].Value.ToString());
                                        int iIndex;
                                        iIndex = _oDadosTransportador.FindIndex(odt => odt.CodigoCorreios == sDescricao);
                                        if (iIndex > -1)
                                        {
                                            oDados.Add(new eCommerce.DadosTransportador(_oDadosTransportador[iIndex].CodigoCorreios, _oDadosTransportador[iIndex].CodigoCorreios, _oDadosTransportador[iIndex].idServicoCorreios, orow.Cells["cmbGrupoImagem"].Value.ToString(), _oDadosTransportador[iIndex].NomeCorreios, _oDadosTransportador[iIndex].NomeCorreios));
                                        }
                                    }
                                }
                                sDadosGravados = this.MontaDadosString();
                                }));

                                if (oDados != null && oDados.Count() > 0)
                                {
                                    clseCommerce.Classes.clsPublicas.DadosConfiguracaoTransportadoras(_sCodEcomm.ToString(), oDados, "W", _oEcommerce);
                                }
                                break;
                        }

                        // The snapshot is updated only after both calls succeed. If either throws,
                        // the exception surfaces at the await and is shown, and the grid still
                        // counts as changed.
                        this._sGuardaDados = sDadosGravados;
                    });
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("GravarDados: " + ex.Message);
            }
            finally
            {
                // The message window is released and its task awaited, so it is gone before
                // F12Button_Click enables the buttons again.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }

        /// <summary>
        /// Joins four trimmed cell texts per row, each followed by a tab: Id, Nome, SIGEP and
        /// image. For example, a row with Id "7", Nome "Frete" and both combos empty gives
        /// "7\tFrete\t\t\t". When the grid has no rows, the result is "".
        /// </summary>
        private string MontaDadosString()
        {
            string sRet = "";
            foreach (DataGridViewRow item in dgvTransportador.Rows)
            {
                sRet = sRet + (item.Cells["Codigo"].Value == null ? "" : item.Cells["Codigo"].Value.ToString()).Trim() + "\t" +
                               (item.Cells["Descricao"].Value == null ? "" : item.Cells["Descricao"].Value.ToString()).Trim() + "\t" +
                               Publicas.objAUX.GetValueNothing(item.Cells["cmbGrupo"].Value, "").ToString().Trim() + "\t" +
                               Publicas.objAUX.GetValueNothing(item.Cells["cmbGrupoImagem"].Value, "").ToString().Trim() + "\t";
            }
            return sRet;
        }

        /// <summary>
        /// Returns DSC_VALOR from the first row that matches all four filters. It returns "" when
        /// the table is null, empty or has no match.
        /// </summary>
        private string FindDadosConfiguracao(DataTable dtDados, string sSecao, string sChave, string sTipo, string sTerminal)
        {
            string sRet = "";
            try
            {
                if (dtDados != null && dtDados.Rows.Count > 0)
                {
                    DataRow[] oRow;
                    // Single quotes are doubled so a value containing an apostrophe cannot break
                    // the DataTable.Select expression.
                    oRow = dtDados.Select("dsc_secao = '" + (sSecao ?? "").Replace("'", "''") + "' and dsc_chave = '" + (sChave ?? "").Replace("'", "''") + "' and flg_tipo = '" + (sTipo ?? "").Replace("'", "''") + "' and cod_terminal = '" + (sTerminal ?? "").Replace("'", "''") + "'");
                    if (oRow != null && oRow.Count() > 0)
                    {
                        sRet = oRow[0]["DSC_VALOR"].ToString();
                    }
                    else
                    {
                        sRet = "";
                    }
                }
            }
            catch (Exception ex)
            {
                sRet = "";
                // Any error is rethrown as a new Exception that carries the method name and the
                // original message.
                throw new Exception("FindDadosConfiguracao: \n" + ex.Message);
            }

            return sRet;
        }

        /// <summary>
        /// For Avanti and Entretela, resets the shop's configuration defaults. For every code it
        /// then reads the general configuration with "R". Errors are shown in a message box, not
        /// thrown.
        /// </summary>
        private void ValoresDefault()
        {
            try
            {
                switch (_sCodEcomm)
                {
                    case enumeCommerce.Avanti:
                    case enumeCommerce.Entretela:
                        _oEcommerce.DefaultDadosConfiguracao(_sCodEcomm);
                        break;
                }

                //dados genericos
                _oEcommerce.DadosConfiguracaoGeral("R");

            }
            catch (Exception ex)
            {
                MessageBox.Show("ValoresDefault: " + ex.Message);
            }
        }

        /// <summary>
        /// Sets visibility and enabled state from the number at the end of each control's name. For
        /// example, with iNivel 2, "label1" and "label2" are shown and "label3" is hidden. Controls
        /// whose names give no positive number are shown only when iNivel is above 1.
        /// </summary>
        private void Visivel(int iNivel, bool bExibir, int iCheckBox)
        {
            int iResult = -1;

            foreach (Control oControl in this.Controls)
            {
                oControl.GetType().ToString();
                // LinkLabel is tested before Label because a LinkLabel is also a Label.
                if (oControl is LinkLabel)
                {
                    // TryParse sets iResult to 0 when it fails, so a number from an earlier
                    // control never carries over.
                    int.TryParse((oControl as LinkLabel).Name.ToLower().Replace("llbl", ""), out iResult);
                    if (iResult > 0)
                    {
                        (oControl as LinkLabel).Visible = false;
                        (oControl as LinkLabel).Enabled = false;
                    }
                }
                else if (oControl is Label)
                {
                    // Labels with "line" in their name are skipped, which leaves the frame lines
                    // alone.
                    if ((oControl as Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) == -1)
                    {
                        int.TryParse((oControl as Label).Name.ToLower().Replace("label", ""), out iResult);
                        if (iResult > 0)
                        {
                            (oControl as Label).Visible = (iNivel >= 1 && iResult <= iNivel);
                            (oControl as Label).Enabled = !bExibir;
                        }
                        else
                        {
                            (oControl as Label).Visible = (iNivel > 1);
                        }
                    }
                }
                else if (oControl is TextBox)
                {
                    int.TryParse((oControl as TextBox).Name.ToLower().Replace("textbox", ""), out iResult);
                    if (iResult > 0)
                    {
                        (oControl as TextBox).Visible = (iNivel >= 1 && iResult <= iNivel);
                        (oControl as TextBox).Enabled = !bExibir;
                    }
                    else
                    {
                        (oControl as TextBox).Visible = (iNivel > 1);
                    }
                }
                else if (oControl is ComboBox)
                {
                    // When bExibir is false, combo boxes are enabled only for iNivel of 0 or less.
                    if (!bExibir)
                    {
                        (oControl as ComboBox).Enabled = (iNivel <= 0);
                    }
                    else
                    {
                        (oControl as ComboBox).Enabled = true;
                    }
                }
            }

            // Check boxes follow the same numbering rule against iCheckBox, and only when
            // iCheckBox is 0 or more.
            if (iCheckBox >= 0)
            {
                foreach (Control oControl in this.Controls)
                {
                    oControl.GetType().ToString();
                    if (oControl is CheckBox)
                    {
                        int.TryParse((oControl as CheckBox).Name.ToLower().Replace("checkbox", ""), out iResult);
                        if (iResult > 0)
                        {
                            (oControl as CheckBox).Visible = (iCheckBox >= 1 && iResult <= iCheckBox);
                            (oControl as CheckBox).Enabled = !bExibir;
                        }
                        else
                        {
                            (oControl as CheckBox).Visible = (iCheckBox > 1);
                        }
                    }
                }
            }
        }

        #region Eventos

        /// <summary>
        /// The Enabled test stops a second run while a prompt is open, for example from the F9 key.
        /// The Yes/No prompt appears only when the grid differs from the snapshot, and No is the
        /// default. Declining re-enables both buttons and keeps the form open.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F9Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;
                    DialogResult oResult = DialogResult.Yes;

                    dgvTransportador.EndEdit();
                    if (_sGuardaDados != this.MontaDadosString())
                    {
                        oResult = MessageBox.Show(this, "Os Dados Alterados Serão Ignorados !\n" +
                                                        "Confirma ?", "Atenção", MessageBoxButtons.YesNo,
                                                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);

                    }

                    if (oResult == DialogResult.Yes)
                    {
                        // _bClose must be set before Close so FormClosing lets this close through.
                        _bClose = true;
                        Close();
                    }
                    else
                    {
                        F9Button.Enabled = true;
                        F12Button.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }

        /// <summary>
        /// Both buttons stay disabled while saving and are enabled again in finally, even after an
        /// error.
        /// </summary>
        private async void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F12Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;
                    await this.GravarDados();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click",
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }

        #endregion

        #region Eventos Auxiliares

        /// <summary>
        /// Any close not started by a confirmed F9 runs the F9 logic. If the user declines, _bClose
        /// stays false and the close is cancelled.
        /// </summary>
        private void FormConfigTransportador_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!_bClose)
            {
                this.F9Button_Click(null, new EventArgs());
                e.Cancel = !_bClose;
            }
        }

        /// <summary>
        /// KeyPreview, set in the constructor, lets the form see keys before the focused control.
        /// Only keys pressed without modifiers are handled. Enter moves focus to the next control
        /// and is suppressed.
        /// </summary>
        private void FormConfigTransportador_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Modifiers == 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.Return:
                        e.SuppressKeyPress = true;
                        e.Handled = true;
                        this.SelectNextControl(this.ActiveControl, true, true, true, true);
                        break;
                    case Keys.F9:
                        this.F9Button_Click(sender, e);
                        break;
                    case Keys.F12:
                        this.F12Button_Click(sender, e);
                        break;
                }
            }
        }

        private void FormConfigTransportador_Load(object sender, EventArgs e)
        {
            try
            {
                // Setting _bClose before Close on failure stops FormClosing from prompting. The
                // error message is shown after the close request.
                _bClose = false;
                this.DesenharTela(false);
            }
            catch (Exception ex)
            {
                _bClose = true;
                this.Close();
                MessageBox.Show("FormConfigTransportador_Load: \n" + ex.Message);
            }
        }

        #endregion

        /// <summary>
        /// The grid reuses its editing ComboBox, so the handler is removed before it is added. This
        /// keeps it attached only once. Owner draw sends item painting to ComboBox_DrawItem.
        /// </summary>
        private void dgvTransportador_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (e.Control is ComboBox)
            {
                ComboBox cb = (ComboBox)e.Control;
                cb.DrawMode = DrawMode.OwnerDrawFixed;
                try
                {
                    cb.DrawItem -= ComboBox_DrawItem;
                }
                catch { }
                cb.DrawItem += ComboBox_DrawItem;
            }
        }

        /// <summary>
        /// Nothing is drawn when there is no item. Column index 3 is the image combo and 2 is the
        /// SIGEP combo, following the order the columns are added in DesenharTela.
        /// </summary>
        private void ComboBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            if (e.Index < 0)
            {
                return;
            }

            string itemText;
            if (this.dgvTransportador.CurrentCell.ColumnIndex == 3)
            {
                Graphics g = e.Graphics;

                itemText = (sender as ComboBox).Items[e.Index].ToString();
                int textX = e.Bounds.Left + 25;
                int textY = e.Bounds.Top + 1;

                e.DrawBackground();

                // Item 0 is the blank entry and gets no image. Item k gets image k-1, so item 2
                // draws imageList1 image 1 in a 12 × 12 box, with its text 25 pixels from the left
                // edge.
                if (e.Index > 0)
                {
                    g.DrawImage(imageList1.Images[e.Index - 1], new Rectangle(6, textY + 2, 12, 12));
                }

                g.DrawString(itemText, dgvTransportador.Font, Brushes.Black, textX, textY);
                e.DrawFocusRectangle();
            }
            else
            {
                if (this.dgvTransportador.CurrentCell.ColumnIndex == 2)
                {
                    e.DrawBackground();
                    // The SIGEP text is read from the current row's cell item list, which holds
                    // the same items as the editing combo.
                    itemText = ((DataGridViewComboBoxCell)dgvTransportador.CurrentRow.Cells[2]).Items[e.Index].ToString();
                    e.Graphics.DrawString(itemText, dgvTransportador.Font, Brushes.Black, e.Bounds);
                    e.DrawFocusRectangle();
                }
            }

        }
        /// <summary>
        /// Disposing components also disposes imageList1, which was created with that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The constructor re-anchors these controls afterwards, and this is where
        /// the button, grid and form event handlers are attached.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormConfigTransportador));
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.dgvTransportador = new System.Windows.Forms.DataGridView();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTransportador)).BeginInit();
            this.SuspendLayout();
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(13, 247);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(565, 2);
            this.lblMiddleLineBottom.TabIndex = 5;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(14, 298);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(565, 2);
            this.lblBottomLine.TabIndex = 6;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(13, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(565, 2);
            this.lblTopLine.TabIndex = 3;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(576, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 288);
            this.lblRightLine.TabIndex = 4;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(13, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 289);
            this.lblLeftLine.TabIndex = 7;
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(313, 258);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(75, 31);
            this.F12Button.TabIndex = 2;
            this.F12Button.Text = "F12";
            this.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // F9Button
            // 
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.Location = new System.Drawing.Point(221, 258);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 1;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // dgvTransportador
            // 
            this.dgvTransportador.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvTransportador.Location = new System.Drawing.Point(23, 20);
            this.dgvTransportador.Name = "dgvTransportador";
            this.dgvTransportador.Size = new System.Drawing.Size(545, 216);
            this.dgvTransportador.TabIndex = 0;
            this.dgvTransportador.EditingControlShowing += new System.Windows.Forms.DataGridViewEditingControlShowingEventHandler(this.dgvTransportador_EditingControlShowing);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // FormConfigTransportador
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(608, 310);
            this.Controls.Add(this.dgvTransportador);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.F9Button);
            this.Name = "FormConfigTransportador";
            this.Text = "FormConfigTransportador";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormConfigTransportador_FormClosing);
            this.Load += new System.EventHandler(this.FormConfigTransportador_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormConfigTransportador_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.dgvTransportador)).EndInit();
            this.ResumeLayout(false);

        }
    }
}
