/*
 * Lets the user pick one client from a database list and hands the choice back through public
 * fields. The caller sets sCliente before showing the form. The Load handler builds the query from
 * it, fills dtCliente and shows four columns, or closes the form at once when no rows come back or
 * the read throws. F12 or Enter copies the current row's code, wrapped in single quotes, into
 * sCodigo and the matching DataRow into _drCliente, then closes. F9 or Escape closes without
 * setting either field. The F5 and F6 buttons are hidden and disabled in the constructor, so their
 * toggles never run from the keyboard.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Conexao;
using static Conexao.ADOSeven;
using Auxiliares;

namespace Clientes_Cobranca
{
    public partial class FormClienteGrid : Form
    {
        private CommandCobranca CommandCobranca = new CommandCobranca();
        private GenericCommand oCommand = new GenericCommand();
        private GenericSql oAdo = new GenericSql();
        DataGridViewCheckBoxColumn sel = new DataGridViewCheckBoxColumn();
        Exception ex;
        DataTable dtCliente;
        /// <summary>
        /// Input filter passed to SelectCliente on load; Enter overwrites it with the chosen row's
        /// RAZAO_SOCIAL value.
        /// </summary>
        public string sCliente;
        public string sCodigo;
        /// <summary>
        /// Counts the rows the F5 and F6 toggles have set to true; bt_todos_Click compares it with
        /// the row count to choose between clearing all rows and setting all rows.
        /// </summary>
        private int iCntChk;
        /// <summary>
        /// Stays null until F12 or Enter finds the current row's code in dtCliente, so the caller
        /// can test it to see whether a client was chosen.
        /// </summary>
        public DataRow _drCliente;
        FrmShowAlert oMsg = new FrmShowAlert();
        public FormClienteGrid()
        {
            InitializeComponent();
            // KeyDown checks both Enabled and Visible, so hiding and disabling these buttons also
            // switches off F5 and F6.
            bt_marcar.Enabled = false;
            bt_todos.Enabled = false;
            bt_marcar.Visible = false;
            bt_todos.Visible = false;

        }
        /// <summary>
        /// Rebinds the grid to dtCliente and leaves only code, name, CNPJ/CPF and phone visible, in
        /// that display order.
        /// </summary>
        private void montaGrid()
        {

            // DataSource is cleared first because Rows.Clear is only allowed on an unbound grid.
            if(dtg_Cliente.DataSource != null)
            {
                dtg_Cliente.DataSource = null;
                dtg_Cliente.Columns.Clear();
                dtg_Cliente.Rows.Clear();
            }
            dtg_Cliente.RowHeadersVisible = false;
            dtg_Cliente.DataSource = dtCliente;
            dtg_Cliente.Columns.OfType<DataGridViewColumn>().ToList().ForEach(col => col.Visible = false);

            dtg_Cliente.Columns["cod_cliente"].HeaderText = "Código";
            dtg_Cliente.Columns["cod_cliente"].Visible = true;
            dtg_Cliente.Columns["cod_cliente"].Width = 100;
            dtg_Cliente.Columns["cod_cliente"].DisplayIndex = 0;
            dtg_Cliente.Columns["cod_cliente"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dtg_Cliente.Columns["cod_cliente"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

            dtg_Cliente.Columns["razao_social"].HeaderText = "Nome";
            dtg_Cliente.Columns["razao_social"].Visible = true;
            dtg_Cliente.Columns["razao_social"].Width = 200;
            dtg_Cliente.Columns["razao_social"].DisplayIndex = 1;
            dtg_Cliente.Columns["razao_social"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dtg_Cliente.Columns["razao_social"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

            dtg_Cliente.Columns["cnpj_cpf"].HeaderText = "CNPJ/CPF";
            dtg_Cliente.Columns["cnpj_cpf"].Visible = true;
            dtg_Cliente.Columns["cnpj_cpf"].Width = 100;
            dtg_Cliente.Columns["cnpj_cpf"].DisplayIndex = 2;
            dtg_Cliente.Columns["cnpj_cpf"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dtg_Cliente.Columns["cnpj_cpf"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

            dtg_Cliente.Columns["nro_fone"].HeaderText = "Fone";
            dtg_Cliente.Columns["nro_fone"].Visible = true;
            dtg_Cliente.Columns["nro_fone"].Width = 100;
            dtg_Cliente.Columns["nro_fone"].DisplayIndex = 3;
            dtg_Cliente.Columns["nro_fone"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
            dtg_Cliente.Columns["nro_fone"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            
            
        }

        private void FormClienteGrid_Load(object sender, EventArgs e)
        {
            // Shows the wait alert before the query; the finally block closes it on every path.
            Auxiliar.IniciaShow(ref oMsg, "Verificando Clientes !", this);
            try
            {
                // The table is created once and reused; Clear empties its rows so a reload does
                // not add to earlier results.
                if (dtCliente == null)
                {
                    dtCliente = new DataTable();
                }
                dtCliente.Clear();
                oCommand.Connection = GenericCommand.GenericConnection;
                oCommand.CommandText = CommandCobranca.SelectCliente(sCliente);
                oAdo.GenericReadSql(ref dtCliente, oCommand, "Clientes", ref ex);
                if(dtCliente.Rows.Count > 0)
                { 
                 montaGrid();

                }
                else
                {
                    MessageBox.Show("Registros Não Localizados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                }
               
            }
            catch (Exception)
            {
                MessageBox.Show("Não foi Possivel obter Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);

            }
            finally {
                Auxiliar.FechaShowAndNull(ref oMsg);
                // Closing inside Load when no rows were read ends the dialog straight away, and
                // _drCliente stays null for the caller.
                if (dtCliente == null || dtCliente.Rows.Count < 1)
                {
                    this.Close();
                }
            }

        }

        /// <summary>
        /// Flips the current row's "Seleciona" check and keeps iCntChk in step. It then moves the
        /// current cell down one row so repeated F5 presses walk the list. With 3 rows, toggling
        /// index 1 moves to index 2; at index 2 the test 2 &lt; 2 fails and the cell stays put.
        /// </summary>
        private void bt_marcar_Click(object sender, EventArgs e)
        {
            this.dtg_Cliente.Select();
            int iRowIndex = this.dtg_Cliente.CurrentRow.Index;
            if (bool.Parse(this.dtg_Cliente.Rows[iRowIndex].Cells["Seleciona"].EditedFormattedValue.ToString()) == false)
            {
                this.dtg_Cliente.Rows[iRowIndex].Cells["Seleciona"].Value = (true);
                iCntChk = iCntChk + 1;
            }
            else
            {
                this.dtg_Cliente.Rows[iRowIndex].Cells["Seleciona"].Value = (false);
                iCntChk = iCntChk - 1;
            }
            if (iRowIndex < this.dtg_Cliente.Rows.Count - 1)
            {
                this.dtg_Cliente.CurrentCell = this.dtg_Cliente.Rows[iRowIndex + 1].Cells["Seleciona"];
            }
        }

        /// <summary>
        /// Acts as a select-all/clear-all switch. With 5 rows and 2 checked, the else branch sets
        /// the other 3 and iCntChk becomes 5. The next press matches the row count, clears all 5
        /// and brings the count back to 0.
        /// </summary>
        private void bt_todos_Click(object sender, EventArgs e)
        {
            if (dtg_Cliente.Rows.Count == iCntChk)
            {
                foreach (DataGridViewRow row in dtg_Cliente.Rows)
                {
                    (row.Cells["Seleciona"] as DataGridViewCheckBoxCell).Value = false;
                    iCntChk = iCntChk - 1;
                }
            }
            else {
                foreach (DataGridViewRow row in dtg_Cliente.Rows)
                {
                    if (bool.Parse(row.Cells["Seleciona"].EditedFormattedValue.ToString()) == false)
                    {
                        (row.Cells["Seleciona"] as DataGridViewCheckBoxCell).Value = true;
                        iCntChk = iCntChk + 1;
                    }
                }
            }
        }

        private void F9Button_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void F12Button_Click(object sender, EventArgs e)
        {
            int iRowIndex = -1;
            // Resets the result first, so a failed selection does not leave a code from an earlier
            // choice.
            sCodigo = string.Empty;
            iRowIndex = dtg_Cliente.CurrentRow.Index;
            if (iRowIndex < 0)
            {
                MessageBox.Show("Necessário Selecionar Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }
            // The code is wrapped in single quotes; a code of 123 becomes '123'.
            sCodigo = "'" + dtg_Cliente.Rows[iRowIndex].Cells["cod_cliente"].Value + "'";
            // Finds the source DataRow by comparing string forms of the code. The first match wins
            // if codes repeat, and _drCliente stays unchanged if none match.
            for (int i = 0; i < dtCliente.Rows.Count; i++)
            {
                if (dtg_Cliente.Rows[iRowIndex].Cells["cod_cliente"].Value.ToString() ==
                    dtCliente.Rows[i]["COD_CLIENTE"].ToString())
                {
                    _drCliente = dtCliente.Rows[i];
                    break;
                }

            }

            Close();
        }

        /// <summary>
        /// KeyPreview on the form lets these keys arrive here before the grid sees them. KeyData
        /// includes modifiers, so Shift+F12, for example, matches no case.
        /// </summary>
        private void FormClienteGrid_KeyDown(object sender, KeyEventArgs e)
        {
            Keys Teclas = e.KeyData;
            switch (Teclas)
            {
                case Keys.Escape:
                    {
                        this.Close();
                        break;
                    }
                case Keys.Enter:
                    {
                        int iRowIndex = dtg_Cliente.CurrentRow.Index;
                        // Unlike F12, Enter appends to the existing sCodigo instead of resetting
                        // it; from the initial null this gives '123' for code 123.
                        sCodigo = sCodigo + "'" + dtg_Cliente.Rows[iRowIndex].Cells["cod_cliente"].Value + "'";
                        sCliente = dtg_Cliente.Rows[iRowIndex].Cells["RAZAO_SOCIAL"].Value.ToString();

                        for (int i = 0; i < dtCliente.Rows.Count; i++)
                        {
                            if (dtg_Cliente.Rows[iRowIndex].Cells["cod_cliente"].Value.ToString() ==
                                dtCliente.Rows[i]["COD_CLIENTE"].ToString())
                            {
                                _drCliente = dtCliente.Rows[i];
                                break;
                            }

                        }
                        this.Close();
                        break;
                    }

                case Keys.F5:
                    {
                        if (bt_marcar.Enabled == true && bt_marcar.Visible == true)
                        {
                            bt_marcar_Click(sender, e);
                        }
                        break;
                    }
                case Keys.F6:
                    {
                        if (bt_todos.Enabled == true && bt_todos.Visible == true)
                        {
                            bt_todos_Click(sender, e);
                        }
                        break;
                    }
                // F7 and F8 are caught and do nothing.
                case Keys.F7:
                    {
                        break;
                    }
                case Keys.F8:
                    {
                        break;
                    }
                case Keys.F9:
                    {
                        // F9 and F12 reuse the button handlers, so the keyboard and mouse paths
                        // give the same results.
                        F9Button_Click(sender, e);
                        break;
                    }
                case Keys.F12:
                    {
                        F12Button_Click(sender, e);
                        break;
                    }


            }
        }
    }
}
