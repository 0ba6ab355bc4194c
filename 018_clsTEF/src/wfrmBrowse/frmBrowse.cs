/*
 * A modal picker that shows a copy of dtGrid and returns the chosen row index in iRowSel. Load
 * normalises sTpBrowse and builds the columns; Enter or a double-click confirm the current row
 * with DialogResult.OK, and Escape returns Cancel.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace wfrmBrowse
{
    public partial class frmBrowse : Form
    {
        /// <summary>
        /// Compared after ToUpper and Trim, so " tef" selects the "TEF" layout.
        /// </summary>
        public string sTpBrowse = string.Empty;
        /// <summary>
        /// Stays -1 unless a row was confirmed.
        /// </summary>
        public int iRowSel = -1;
        
        public frmBrowse() { InitializeComponent();}

        /// <summary>
        /// Does nothing when the grid has no current cell; otherwise it records the row and sets
        /// DialogResult, which closes a modal dialog.
        /// </summary>
        private void Confirmar()
        {
            if (dgBrowse.CurrentCell == null) return;
            iRowSel = dgBrowse.CurrentCell.RowIndex;
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Throws when dtGrid is null or the browse type is unknown, and the catch rethrows. On
        /// success it returns false.
        /// </summary>
        private bool DesenharTela()
        {
            Font oFont;
            bool rtn = false;
            try
            {
                dgBrowse.Columns.Clear();
                if (dtGrid != null)
                {
                    // Binds a copy, so sorting or editing in the grid never changes dtGrid.
                    dgBrowse.DataSource = dtGrid.Copy();
                    oFont = new Font("Courier New", 8, System.Drawing.FontStyle.Bold);
                    this.dgBrowse.Font = oFont;
                    dgBrowse.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
                    // Hides every column first; each layout then shows only the columns it names.
                    for (int i = 0; i <= dgBrowse.ColumnCount - 1; i++) { dgBrowse.Columns[i].Visible = false; }
                    
                    switch (sTpBrowse)
                    {
                        case ("TEF"):
                            dgBrowse.Columns["DSC_TEF"].HeaderText = "Gerenciador TEF";
                            dgBrowse.Columns["DSC_TEF"].Visible = true;
                            dgBrowse.Columns["DSC_TEF"].Width = 265;

                            dgBrowse.Columns["DSC_DESCRICAO"].HeaderText = "Rede";
                            dgBrowse.Columns["DSC_DESCRICAO"].Visible = true;
                            dgBrowse.Columns["DSC_DESCRICAO"].Width = 265;

                            this.Width = 560;
                            break;
                        default:
                            throw new Exception("wfrmBrowse: Tipo de Browse Não Definido");
                    }
                }
                else
                {
                    throw new Exception("wfrmBrowse: Dados para Visualizar Não Definido");
                }

            }
            catch (Exception) { throw; }
            return rtn;
        }

        private void frmBrowse_Load(object sender, EventArgs e)
        {
            sTpBrowse = sTpBrowse.ToUpper().Trim();
            DesenharTela();
        }

        private void dgBrowse_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyData)
            {
                // Handled keeps the grid from also acting on Enter after the current row has been
                // recorded.
                case Keys.Return: Confirmar(); e.Handled = true; break;
                case Keys.Escape: DialogResult = DialogResult.Cancel; break;
            }
        }

        private void dgBrowse_CellMouseDoubleClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            Confirmar();
        }
    }
}
