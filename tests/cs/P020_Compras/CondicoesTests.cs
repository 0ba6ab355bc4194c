/*
 * Drives the commercial-conditions form frm_condCom through its own controls and then reads
 * TB_FORNECEDOR_DESCONTO directly with SQL on the fixture's connection to check what the form
 * saved. The constructor points the program's static connection and store row at the fixture. It
 * also switches the thread to pt-BR, and Dispose restores the culture, removes the idle hook and
 * disposes the form. Each test seeds reference rows under codes of its own, opens the form with
 * Abrir, fills fields with Preencher or Buscar, presses buttons with Clicar and reads the saved
 * rows back with Condicoes. Message boxes raised on the test thread are closed from the
 * Application.Idle handler, which records their captions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Auxiliares;
using Compras;
using Conexao;
using Xunit;

namespace Tests.P020
{
    /// <summary>
    /// The commercial conditions screen as 060 formCompras opens it: on the program's connection
    /// (GenericCommand.GenericConnection) and store (Publicas.drEmpresa), against the stand-in.
    /// Message boxes of this test's thread are answered with eResposta and their captions kept in lAvisos.
    /// </summary>
    public class CondicoesTests : IClassFixture<Banco>, IDisposable
    {
        /// <summary>
        /// xUnit shares one fixture across the class's tests, so rows seeded by one test remain for
        /// the next; each test uses its own supplier codes (C1F, C2F, C3F, C4…) so its reads don't
        /// see the others' rows.
        /// </summary>
        readonly Banco oBanco;
        /// <summary>
        /// Captured before the constructor replaces it, so Dispose can hand the thread back with
        /// its earlier culture.
        /// </summary>
        readonly CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;
        /// <summary>
        /// One caption per message box answered during the test; tests compare it with the warnings
        /// they expect or assert it empty.
        /// </summary>
        readonly List<string> lAvisos = new List<string>();
        /// <summary>
        /// Responder compares against this so idle events raised on any other thread are ignored.
        /// </summary>
        readonly Thread oThread = Thread.CurrentThread;
        /// <summary>
        /// Answer given to the next message box; a test sets No to refuse a confirmation and Yes to
        /// accept it.
        /// </summary>
        DialogResult eResposta = DialogResult.Yes;
        /// <summary>
        /// Set only by Abrir; stays null in a test that never opens the form, which the ?. in
        /// Dispose allows.
        /// </summary>
        frm_condCom oTela;

        public CondicoesTests(Banco oFixture)
        {
            oBanco = oFixture;
            // GenericConnection and drEmpresa are static, so they are set again for each test
            // instance that xUnit creates.
            GenericCommand.GenericConnection = oBanco.Conexao;
            var dtLoja = new DataTable();
            dtLoja.Columns.Add("COD_LOJA");
            // A one-column row holding only COD_LOJA; the form's inserts take the store from it,
            // which is why saved rows carry "0001".
            Publicas.drEmpresa = dtLoja.Rows.Add("0001");
            // With pt-BR a discount typed as "12,5" or "7,25" parses with the comma as decimal
            // separator.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            // Idle is raised while a modal box waits in its message loop, which lets Responder
            // answer it even though the button click that opened it has not yet returned.
            Application.Idle += Responder;
        }

        public void Dispose()
        {
            // The event is static, so without removing the handler this instance would keep
            // answering and recording boxes in later tests.
            Application.Idle -= Responder;
            oTela?.Dispose();
            Thread.CurrentThread.CurrentCulture = oCultura;
        }

        void Responder(object sender, EventArgs e)
        {
            // Idle can also be raised on other threads' message loops; those threads' boxes are
            // left alone.
            if (Thread.CurrentThread != oThread) return;
            // ToList takes a copy first, because setting DialogResult closes the box and changes
            // OpenForms while it is being walked; InvokeRequired is false only for boxes made on
            // this thread.
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && !f.InvokeRequired).ToList())
            {
                lAvisos.Add(f.Text);
                // Setting DialogResult on a modal form ends its loop, so the call that showed the
                // box returns this answer.
                f.DialogResult = eResposta;
            }
        }

        void Executar(string sSql)
        {
            using (var oCmd = new SqlCommand(sSql, oBanco.Conexao)) oCmd.ExecuteNonQuery();
        }

        DataTable Ler(string sSql)
        {
            var dt = new DataTable();
            using (var oAdapter = new SqlDataAdapter(sSql, oBanco.Conexao)) oAdapter.Fill(dt);
            return dt;
        }

        /// <summary>
        /// Ordered by the identity column, so Rows[0] is the oldest condition; tests read columns
        /// by position (d[0] is the id, [1] maker, [2] line, [4] discount), so this column order
        /// must stay.
        /// </summary>
        DataTable Condicoes(string sFornecedor) =>
            Ler("SELECT IDE_FORNECEDOR_DESCONTO, COD_FABRICANTE, COD_LINHA_PRODUTO, COD_ATRIBUTO_1, PER_DESCONTO, COD_LOJA FROM TB_FORNECEDOR_DESCONTO " +
                "WHERE COD_FORNECEDOR = '" + sFornecedor + "' ORDER BY IDE_FORNECEDOR_DESCONTO");

        /// <summary>
        /// Searches nested containers as well; Single throws when the name is missing or repeated,
        /// so a renamed control fails the test at once.
        /// </summary>
        T Controle<T>(string sNome) where T : Control => (T)oTela.Controls.Find(sNome, true).Single();

        /// <summary>
        /// Looked up again on each use, so it always returns the grid as the form currently holds
        /// it.
        /// </summary>
        DataGridView Grade => Controle<DataGridView>("dgvCondicoes");

        void Abrir(string sFornecedor)
        {
            oTela = new frm_condCom();
            oTela.Show();
            // null leaves the supplier unchosen, which the list test needs to see every supplier;
            // otherwise the tests then expect the grid to show only this supplier's conditions.
            if (sFornecedor != null) Controle<ComboBox>("cmbFornecedor").SelectedValue = sFornecedor;
        }

        void Preencher(string sFabricante, string sLinha, string sAtributo, string sDesconto)
        {
            // Names are set through Text as a user would type them, so the form itself has to
            // resolve "LAB UM" and the like to their codes.
            Controle<ComboBox>("cmbFabricante").Text = sFabricante;
            Controle<ComboBox>("cmbLinha").Text = sLinha;
            Controle<ComboBox>("cmbAtributo").Text = sAtributo;
            Controle<TextBox>("txtDesconto").Text = sDesconto;
        }

        void Clicar(string sBotao) => Controle<Button>(sBotao).PerformClick();

        /// <summary>Enter in a list, which searches the names starting with what is typed.</summary>
        void Buscar(string sLista, string sTexto)
        {
            ComboBox cmb = Controle<ComboBox>(sLista);
            cmb.Text = sTexto;
            // OnKeyDown is protected, so it is invoked by reflection; this raises the combo's
            // KeyDown for Enter without needing keyboard focus.
            typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                           .Invoke(cmb, new object[] { new KeyEventArgs(Keys.Enter) });
        }

        /// <summary>
        /// Takes the first column of each bound row as the code; this works only while the combo's
        /// items are DataRowViews.
        /// </summary>
        static string[] Codigos(ComboBox cmb) => cmb.Items.Cast<DataRowView>().Select(r => r[0].ToString()).ToArray();

        // Job: a supplier's first condition covers all its goods at 0% for this store; the next one
        // takes the maker, line and attribute by name, and the discount; the list shows both.
        [Fact]
        public void IncluiAPrimeiraCondicaoDoFornecedorEDepoisPorFabricanteLinhaEAtributo()
        {
            // One type F distributor, used as the supplier, and one type A maker, used in the
            // second condition.
            Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, COD_TIPO_FABRICANTE) VALUES ('C1F', 'DIST UM', 'F'), ('C1A', 'LAB UM', 'A')");
            Executar("INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('71', 'LINHA UM')");
            Executar("INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1) VALUES ('C1AT', 'ATRIB UM')");
            Abrir("C1F");
            // The new supplier has no conditions yet, so the grid starts empty.
            Assert.Equal(0, Grade.Rows.Count);

            // With blank fields and no condition yet, the first Incluir writes the catch-all row:
            // no maker, line or attribute, 0% and this store.
            Clicar("btnIncluir");
            DataRow r = Condicoes("C1F").Rows.Cast<DataRow>().Single();
            Assert.Equal(0m, r["PER_DESCONTO"]);
            Assert.Equal("0001", r["COD_LOJA"]);
            Assert.True(r.IsNull("COD_FABRICANTE") && r.IsNull("COD_LINHA_PRODUTO") && r.IsNull("COD_ATRIBUTO_1"));

            // "12,5" under pt-BR becomes 12.5, which is saved as the decimal 12.5m.
            Preencher("LAB UM", "LINHA UM", "ATRIB UM", "12,5");
            Clicar("btnIncluir");
            r = Condicoes("C1F").Rows[1];
            // Skip(1) drops the generated id; the rest follows the column order of Condicoes:
            // maker, line, attribute, discount, store.
            Assert.Equal(new object[] { "C1A", "71", "C1AT", 12.5m, "0001" }, r.ItemArray.Skip(1).ToArray());
            Assert.Equal(2, Grade.Rows.Count);
            // Picks the grid row whose FABRICANTE is filled, which is the second condition, since
            // the catch-all row has none.
            DataRowView oLinha = Grade.Rows.Cast<DataGridViewRow>().Select(g => (DataRowView)g.DataBoundItem).Single(v => !v.Row.IsNull("FABRICANTE"));
            Assert.Equal(new object[] { "DIST UM", "LAB UM", "LINHA UM", "ATRIB UM", 12.5m },
                         new[] { "FORNECEDOR", "FABRICANTE", "LINHA", "ATRIBUTO", "DESCONTO %" }.Select(c => oLinha[c]).ToArray());
            Assert.Empty(lAvisos);
        }

        // Jobs: the chosen conditions take the fields' maker and discount (a blank line and
        // attribute clear theirs); a chosen one is deleted only once the question is answered yes.
        [Fact]
        public void AlteraAsCondicoesEscolhidasEExcluiSoComConfirmacao()
        {
            Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, COD_TIPO_FABRICANTE) VALUES ('C2F', 'DIST DOIS', 'D'), ('C2A', 'LAB DOIS', 'A')");
            Executar("INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('72', 'LINHA DOIS')");
            // Three conditions on the same line with discounts 1, 2 and 3, so the rows can be told
            // apart after the change.
            Executar("INSERT INTO TB_FORNECEDOR_DESCONTO (COD_FORNECEDOR, COD_LINHA_PRODUTO, PER_DESCONTO, COD_LOJA) VALUES ('C2F', '72', 1, '0001'), ('C2F', '72', 2, '0001'), ('C2F', '72', 3, '0001')");
            int[] aIdes = Condicoes("C2F").Rows.Cast<DataRow>().Select(d => Convert.ToInt32(d[0])).ToArray();
            Abrir("C2F");

            // Rows are found by id rather than by position, since the grid's order isn't tied to
            // the table's.
            Func<int, DataGridViewRow> Linha = i => Grade.Rows.Cast<DataGridViewRow>().Single(g => Convert.ToInt32(g.Cells["IDE_FORNECEDOR_DESCONTO"].Value) == i);
            Grade.ClearSelection();
            Linha(aIdes[0]).Selected = true;
            Linha(aIdes[1]).Selected = true;
            // Blank line and attribute clear those columns to DBNull on both chosen rows, as the
            // asserts below show.
            Preencher("LAB DOIS", "", "", "7,25");
            Clicar("btnAlterar");
            DataTable dt = Condicoes("C2F");
            Assert.Equal(new object[] { "C2A", DBNull.Value, 7.25m }, new object[] { dt.Rows[0][1], dt.Rows[0][2], dt.Rows[0][4] });
            Assert.Equal(new object[] { "C2A", DBNull.Value, 7.25m }, new object[] { dt.Rows[1][1], dt.Rows[1][2], dt.Rows[1][4] });
            // The third row was not chosen, so it keeps its line and its 3% discount.
            Assert.Equal(new object[] { DBNull.Value, "72", 3m }, new object[] { dt.Rows[2][1], dt.Rows[2][2], dt.Rows[2][4] });

            Grade.ClearSelection();
            Linha(aIdes[2]).Selected = true;
            // Responder answers No to the confirmation, so the delete must leave all three rows.
            eResposta = DialogResult.No;
            Clicar("btnExcluir");
            Assert.Equal(3, Condicoes("C2F").Rows.Count);

            eResposta = DialogResult.Yes;
            Clicar("btnExcluir");
            // After Yes, only the first two ids remain.
            Assert.Equal(aIdes.Take(2), Condicoes("C2F").Rows.Cast<DataRow>().Select(d => Convert.ToInt32(d[0])));
            Assert.Equal(2, Grade.Rows.Count);
            // One "Atenção" caption for each delete question, the refused one and the accepted
            // one.
            Assert.Equal(new[] { "Atenção", "Atenção" }, lAvisos);
        }

        // A maker name that is not registered, or a discount that is not a number, is reported
        // and nothing is saved.
        [Fact]
        public void NomeNaoCadastradoOuDescontoInvalidoNaoGravam()
        {
            Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, COD_TIPO_FABRICANTE) VALUES ('C3F', 'DIST TRES', 'F'), ('C3A', 'LAB TRES', 'A')");
            // A catch-all row already exists, so the following Incluir calls are not treated as
            // the supplier's first condition.
            Executar("INSERT INTO TB_FORNECEDOR_DESCONTO (COD_FORNECEDOR, PER_DESCONTO, COD_LOJA) VALUES ('C3F', 0, '0001')");
            Abrir("C3F");

            // DIST TRES is registered as type F, not as a maker, so this maker name is reported
            // and nothing is saved.
            Preencher("DIST TRES", "", "", "5");
            Clicar("btnIncluir");
            // "cinco" is not a number, so the discount is reported and nothing is saved.
            Preencher("LAB TRES", "", "", "cinco");
            Clicar("btnIncluir");

            // Only the seeded catch-all row is left, and there is one warning caption for each
            // refused Incluir.
            Assert.Equal(1, Condicoes("C3F").Rows.Count);
            Assert.Equal(new[] { "Atenção", "Atenção" }, lAvisos);
        }

        // The supplier list holds distributors and suppliers (types F and D) but no maker and no
        // INDETERMINADO; Enter searches by the start of the name, quotes included. The maker list
        // searches makers (type A) only.
        [Fact]
        public void ListasBuscamPeloInicioDoNomeNoTipoCerto()
        {
            // In T-SQL '' inside a literal is one apostrophe, so the names saved are D'OURO DIST
            // and D'OURO LAB and the search has to cope with the quote.
            Executar("INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, COD_TIPO_FABRICANTE) VALUES " +
                     "('C4F1', 'D''OURO DIST', 'F'), ('C4F2', 'DROGA QUATRO', 'D'), ('C4A1', 'D''OURO LAB', 'A'), ('C4I', 'INDETERMINADO', 'F')");
            // No supplier is chosen, so the supplier list is left with everything it loads.
            Abrir(null);
            string[] aTodos = Codigos(Controle<ComboBox>("cmbFornecedor"));
            Assert.Contains("C4F1", aTodos);
            Assert.Contains("C4F2", aTodos);
            Assert.DoesNotContain("C4A1", aTodos);
            Assert.DoesNotContain("C4I", aTodos);

            // Of the names beginning with D'OURO only C4F1 is a supplier, because C4A1 is type A.
            Buscar("cmbFornecedor", "D'OURO");
            Assert.Equal(new[] { "C4F1" }, Codigos(Controle<ComboBox>("cmbFornecedor")));
            // The same text in the maker list finds only the type A entry.
            Buscar("cmbFabricante", "D'OURO");
            Assert.Equal(new[] { "C4A1" }, Codigos(Controle<ComboBox>("cmbFabricante")));
            Assert.Empty(lAvisos);
        }
    }
}
