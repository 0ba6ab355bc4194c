/*
 * Keeps a supplier's discount conditions. Loading the form fills the supplier list, and choosing a
 * supplier reloads the grid through dbClass's select. Each button asks dbClass for an insert,
 * update or delete and runs it through Gravar, then reloads the grid. Before any insert or change,
 * Dados turns the typed maker, line and attribute names into codes. Reads go through Ler and
 * writes through Gravar, both on GenericCommand.GenericConnection.
 */
using System;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Auxiliares;
using Conexao;

namespace Compras
{
    /// <summary>
    /// Commercial conditions: the discounts a supplier gives, for all its goods or by maker, product
    /// line or attribute. Lists the chosen supplier's conditions and adds, changes and deletes them
    /// with dbClass's SQL on the program's connection (GenericCommand.GenericConnection).
    /// Enter in a list searches the names that start with what is typed.
    /// </summary>
    public partial class frm_condCom : Form
    {
        /// <summary>
        /// dbClass writes its SQL into the StringBuilder passed by ref. Callers then use either
        /// that builder or the one the method returns.
        /// </summary>
        private readonly dbClass oDb = new dbClass();
        /// <summary>
        /// Runs the SQL: GenericReadSql for the reads in Ler and GenericExecSqlNonQuery for the
        /// writes in Gravar.
        /// </summary>
        private readonly ADOSeven.GenericSql oSql = new ADOSeven.GenericSql();

        public frm_condCom()
        {
            InitializeComponent();
        }

        private void frm_condCom_Load(object sender, EventArgs e)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                // An empty filter asks for every supplier. Binding the list in Lista can raise
                // SelectedIndexChanged, which then loads the grid for the first supplier.
                Lista(cmbFornecedor, oDb.selectFornecedor(ref sb, ""));
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro frm_condCom_Load", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmbBusca_KeyDown(object sender, KeyEventArgs e)
        {
            // Only Enter starts a search. Marking the key handled keeps the combo from treating
            // Enter as ordinary input.
            if (e.KeyCode != Keys.Enter) return;
            e.Handled = true;
            try
            {
                ComboBox cmb = (ComboBox)sender;
                string sTexto = cmb.Text.Trim();
                StringBuilder sb = new StringBuilder();
                // The sender decides which search runs, and any combo other than the first three
                // gets the attribute search. The third argument is empty here, while Dados passes
                // a "ver" value when it needs one exact name.
                if (cmb == cmbFornecedor) oDb.selectFornecedor(ref sb, sTexto);
                else if (cmb == cmbFabricante) oDb.selectFabricante(ref sb, sTexto, "");
                else if (cmb == cmbLinha) oDb.selectLinha(ref sb, sTexto, "");
                else oDb.selectAtributo(ref sb, sTexto, "");
                // Rebinding replaces the list with the matches. For the supplier combo this can
                // change the selection and so reload the grid.
                Lista(cmb, sb);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro cmbBusca_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void cmbFornecedor_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                CarregaCondicoes();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro cmbFornecedor_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>The chosen row's maker, line, attribute and discount go to the fields for a change.</summary>
        private void dgvCondicoes_SelectionChanged(object sender, EventArgs e)
        {
            // CurrentRow is null when the grid is empty or unbound. DataBoundItem is a DataRowView
            // because the grid is bound to the DataTable from Ler.
            DataRowView drv = dgvCondicoes.CurrentRow == null ? null : dgvCondicoes.CurrentRow.DataBoundItem as DataRowView;
            if (drv == null) return;
            cmbFabricante.Text = drv["FABRICANTE"].ToString();
            cmbLinha.Text = drv["LINHA"].ToString();
            cmbAtributo.Text = drv["ATRIBUTO"].ToString();
            // A null discount clears the field. Any other value is shown with two decimals in the
            // current culture, so 5 becomes "5,00" under pt-BR, the same culture Dados parses
            // with.
            txtDesconto.Text = drv["DESCONTO %"] is DBNull ? "" : Convert.ToDecimal(drv["DESCONTO %"]).ToString("N2");
        }

        /// <summary>
        /// A supplier's first condition covers all its goods with no discount; the next ones take
        /// the maker, line, attribute and discount in the fields.
        /// </summary>
        private void btnIncluir_Click(object sender, EventArgs e)
        {
            try
            {
                // SelectedValue is null when nothing is chosen, and Convert.ToString of a null
                // object gives "", so this single check covers both cases.
                string sFornecedor = Convert.ToString(cmbFornecedor.SelectedValue);
                if (sFornecedor == "")
                {
                    MessageBox.Show("Escolha o fornecedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }

                StringBuilder sb = new StringBuilder();
                string sCaso;
                // An empty grid means the supplier has no conditions yet. The count comes from the
                // last reload of the grid, not from the database.
                if (dgvCondicoes.Rows.Count == 0)
                {
                    sCaso = "Primeiro";
                    // In the Primeiro case the values list is finished here with only the supplier
                    // and store parameters.
                    oDb.montaInsert(ref sb, ref sCaso);
                    sb.AppendLine("@COD_FORNECEDOR, @COD_LOJA)");
                    // The store code comes from the current company row in Publicas.drEmpresa.
                    Gravar(sb.ToString(), "@COD_FORNECEDOR", sFornecedor, "@COD_LOJA", Publicas.drEmpresa["COD_LOJA"]);
                }
                else
                {
                    object oFabricante, oLinha, oAtributo;
                    decimal dDesconto;
                    // Dados has already shown its message when a name is not registered or the
                    // discount is not a number.
                    if (!Dados(out oFabricante, out oLinha, out oAtributo, out dDesconto)) return;
                    sCaso = "Comum";
                    oDb.montaInsert(ref sb, ref sCaso);
                    // Parameters go in as name/value pairs. A blank maker, line or attribute is
                    // sent as DBNull.
                    Gravar(sb.ToString(), "@COD_FORNECEDOR", sFornecedor, "@COD_FABRICANTE", oFabricante, "@COD_LINHA_PRODUTO", oLinha,
                           "@COD_ATRIBUTO_1", oAtributo, "@PER_DESCONTO", dDesconto, "@COD_LOJA", Publicas.drEmpresa["COD_LOJA"]);
                }
                // The reload shows the new row, and the next Incluir then counts it, so it takes
                // the Comum path.
                CarregaCondicoes();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro btnIncluir_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>Gives every chosen condition the maker, line, attribute and discount in the fields.</summary>
        private void btnAlterar_Click(object sender, EventArgs e)
        {
            try
            {
                string sIdes = Escolhidas();
                if (sIdes == "") return;

                object oFabricante, oLinha, oAtributo;
                decimal dDesconto;
                // One set of values is applied to every chosen row.
                if (!Dados(out oFabricante, out oLinha, out oAtributo, out dDesconto)) return;

                StringBuilder sb = new StringBuilder();
                // The chosen ids go into the statement text through montaUpdate, while the new
                // values go in as parameters.
                Gravar(oDb.montaUpdate(ref sb, sIdes), "@FABRICANTE", oFabricante, "@LINHA", oLinha, "@ATRIBUTO", oAtributo, "@DESCONTO", dDesconto);
                CarregaCondicoes();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro btnAlterar_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void btnExcluir_Click(object sender, EventArgs e)
        {
            try
            {
                string sIdes = Escolhidas();
                if (sIdes == "") return;
                // The default button is No, so pressing Enter does not delete anything.
                if (MessageBox.Show("Excluir as condições escolhidas ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                    MessageBoxDefaultButton.Button2) != DialogResult.Yes) return;

                StringBuilder sb = new StringBuilder();
                // Only the ids enter the statement, so no parameters are passed.
                Gravar(oDb.montaDelete(ref sb, sIdes));
                CarregaCondicoes();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro btnExcluir_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void CarregaCondicoes()
        {
            string sFornecedor = Convert.ToString(cmbFornecedor.SelectedValue);
            StringBuilder sb = new StringBuilder();
            // With no supplier chosen the grid is unbound and shows nothing.
            dgvCondicoes.DataSource = sFornecedor == "" ? null : Ler(oDb.montaSelect(ref sb, sFornecedor).ToString());
            // The code columns stay in the data but are hidden, and Escolhidas still reads
            // IDE_FORNECEDOR_DESCONTO from these hidden cells. Contains skips any column the grid
            // does not have, which includes every column when the grid is unbound.
            foreach (string sCodigo in new[] { "COD_FORNECEDOR", "IDE_FORNECEDOR_DESCONTO", "COD_FABRICANTE", "COD_LINHA_PRODUTO", "COD_ATRIBUTO_1" })
                if (dgvCondicoes.Columns.Contains(sCodigo)) dgvCondicoes.Columns[sCodigo].Visible = false;
        }

        /// <summary>The ids of the chosen conditions, separated by commas; empty, with a message, when none is chosen.</summary>
        private string Escolhidas()
        {
            // For example, choosing the rows with ids 12 and 15 gives "12,15" in SelectedRows
            // order. Choosing no rows gives "".
            string sIdes = string.Join(",", dgvCondicoes.SelectedRows.Cast<DataGridViewRow>()
                                                       .Select(r => Convert.ToString(r.Cells["IDE_FORNECEDOR_DESCONTO"].Value)));
            if (sIdes == "") MessageBox.Show("Escolha as condições.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            return sIdes;
        }

        /// <summary>
        /// The codes of the maker, line and attribute typed (DBNull where nothing is typed), each
        /// found by its exact name, and the discount. False, with a message, when a name is not
        /// registered or the discount is not a number.
        /// </summary>
        private bool Dados(out object oFabricante, out object oLinha, out object oAtributo, out decimal dDesconto)
        {
            StringBuilder sbFabricante = new StringBuilder(), sbLinha = new StringBuilder(), sbAtributo = new StringBuilder();
            // Out parameters must all be assigned before any early return.
            oLinha = oAtributo = null;
            dDesconto = 0;

            // Each lookup runs only if the one before it passed. The first failure focuses its
            // combo and stops the check.
            oFabricante = Codigo(cmbFabricante, oDb.selectFabricante(ref sbFabricante, cmbFabricante.Text.Trim(), "verFabricante"), "Fabricante");
            if (oFabricante == null) return false;
            oLinha = Codigo(cmbLinha, oDb.selectLinha(ref sbLinha, cmbLinha.Text.Trim(), "verLinha"), "Linha");
            if (oLinha == null) return false;
            oAtributo = Codigo(cmbAtributo, oDb.selectAtributo(ref sbAtributo, cmbAtributo.Text.Trim(), "verAtributo"), "Atributo");
            if (oAtributo == null) return false;

            // NumberStyles.Number accepts a sign and thousands separators in the current culture.
            // An empty field fails, so a discount of zero must be typed as 0.
            if (!decimal.TryParse(txtDesconto.Text, NumberStyles.Number, CultureInfo.CurrentCulture, out dDesconto))
            {
                MessageBox.Show("Desconto inválido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                txtDesconto.Focus();
                return false;
            }
            return true;
        }

        private object Codigo(ComboBox cmb, StringBuilder sbSql, string sCampo)
        {
            // A blank name gives DBNull, so that field of the condition stays empty, and the SQL
            // passed in is not run. Null is returned only for a failure, and that is what Dados
            // checks for.
            if (cmb.Text.Trim() == "") return DBNull.Value;
            DataTable dt = Ler(sbSql.ToString());
            if (dt.Rows.Count == 0)
            {
                MessageBox.Show(sCampo + " não cadastrado: " + cmb.Text.Trim(), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                cmb.Focus();
                return null;
            }
            // The first column of the first row is taken as the code. If several names match, the
            // extra rows are ignored.
            return dt.Rows[0][0];
        }

        /// <summary>A list shows the names of a search's rows (code, name) and gives the code of the chosen one.</summary>
        private void Lista(ComboBox cmb, StringBuilder sbSql)
        {
            // Column 0 is the code and column 1 the name shown. A result with fewer than two
            // columns throws here.
            DataTable dt = Ler(sbSql.ToString());
            cmb.DisplayMember = dt.Columns[1].ColumnName;
            cmb.ValueMember = dt.Columns[0].ColumnName;
            cmb.DataSource = dt;
        }

        private DataTable Ler(string sSql)
        {
            DataTable dt = new DataTable();
            Exception oErro = null;
            // Reads the result into a table named "Tabela" on the shared connection.
            oSql.GenericReadSql(ref dt, new GenericCommand(sSql, GenericCommand.GenericConnection), "Tabela", ref oErro, true);
            return dt;
        }

        /// <summary>Runs a change with its values as parameters, given as pairs of name and value.</summary>
        private void Gravar(string sSql, params object[] aParametros)
        {
            GenericCommand oCmd = new GenericCommand(sSql, GenericCommand.GenericConnection);
            // Steps by two, taking even indexes as names and odd indexes as values, so ("@A", 1,
            // "@B", 2) adds two parameters. An odd count runs past the array.
            for (int i = 0; i < aParametros.Length; i += 2)
                oCmd.Parameters.AddWithValue((string)aParametros[i], aParametros[i + 1]);
            oSql.GenericExecSqlNonQuery(oCmd, true);
        }
    }
}
