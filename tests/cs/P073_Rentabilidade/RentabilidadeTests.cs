/*
 * Drives the profitability screen through Passos. Each test seeds store 073 and three products,
 * and builds a working folder whose Dados.cfg points at that store. It makes that folder the
 * current directory under pt-BR culture, then plays the selection screen and the grid as timed
 * steps. Results are read from the grid's cells or, for writes, straight from TB_PRODUTO_ESTOQUE
 * through Pmu. Dispose puts back the directory and culture captured when the instance was built,
 * so the next test starts from the same place.
 */
using System;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Rentabilidade;
using Tests.P020;
using Tests.P066;
using Xunit;

namespace Tests.P073
{
    /// <summary>
    /// The profitability screen as 060 FormGerencia opens it (new frm_rent, ShowDialog) from a working
    /// folder whose Dados.cfg points at the stand-in: the product selection first, then the grid.
    /// </summary>
    public class RentabilidadeTests : IClassFixture<Banco>, IDisposable
    {
        readonly Banco oBanco;
        readonly Pasta oPasta;
        /// <summary>
        /// Both values are taken by field initialisers, which run before the constructor body
        /// changes the directory and culture.
        /// </summary>
        readonly string sAnterior = Directory.GetCurrentDirectory();
        readonly CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;

        public RentabilidadeTests(Banco oFixture)
        {
            // The fixture's database is shared by every test of the class. IF NOT EXISTS guards
            // only the TB_EMPRESAS insert. The three products and class 73's tax row are deleted
            // and re-inserted on every run, so costs written by an earlier test go back to 8, 12
            // and 4.
            oBanco = oFixture;
            // RENTA: cost 8.00 a pack of 1, sells at 20.00 with 18% tax; RENTB: 12.00 a pack of 2, sells at 10.00, untaxed;
            // SEMPRECO: cost 4.00, no sale price yet.
            Pasta.Executar(oBanco.Conexao,
                "IF NOT EXISTS (SELECT 1 FROM TB_EMPRESAS WHERE COD_LOJA = '073') " +
                "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, DTA_FATURAMENTO) VALUES ('073', 'CENTRO', 'M', 'SP', 0, 2, @FAT) " +
                "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('R731', 'R732', 'R733') DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN ('R731', 'R732', 'R733') " +
                "DELETE FROM TB_OPERACAO_FISCAL WHERE COD_CLASSIFICACAO = '73' " +
                "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_CLASSIFICACAO) VALUES ('R731', 'RENTA DIPIRONA', '73'), ('R732', 'RENTB SORO', NULL), ('R733', 'SEMPRECO ALCOOL', NULL) " +
                "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_COMPRA, VALOR_PMU, QTA_EMBALAGEM, VALOR_VENDA, PER_MARGEM, STATUS_PRODUTO) VALUES " +
                "('R731', '073', 6, 8, 1, 20, 50, 'A'), ('R732', '073', 11, 12, 2, 10, 30, 'A'), ('R733', '073', 4, 4, 1, 0, 0, 'A') " +
                "INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, COD_LOJA, FLG_PRINCIPAL, COD_TRIBUTACAO, PER_TRIBUTACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO, IDE_CFOP, COD_SITUACAO) " +
                "VALUES ('73', '073', 'S', 'T', 18, 'S', 'V', 'F', 'D', 5102, '00')",
                "@FAT", new DateTime(2024, 3, 20));
            // Store 073 goes into Dados.cfg, which the screen reads from the current directory set
            // on the next line.
            oPasta = new Pasta(oBanco, "073");
            Directory.SetCurrentDirectory(oPasta.Caminho);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            // The current directory is moved off the working folder before Pasta.Dispose deletes
            // it.
            Directory.SetCurrentDirectory(sAnterior);
            Thread.CurrentThread.CurrentCulture = oCultura;
            oPasta.Dispose();
        }

        /// <summary>The selection screen's step: products from sDe to sAte, confirmed with F12.</summary>
        static Func<Form, bool> Seleciona(string sDe, string sAte) => Passos.Em<Sel001.FrmSel001>(f =>
        {
            // These are description bounds: "RENT" to "RENTZ" takes RENTA and RENTB but not
            // SEMPRECO.
            Passos.Controle<Control>(f, "DescricaodeTextBox").Text = sDe;
            Passos.Controle<Control>(f, "descricaoateTextBox").Text = sAte;
            // Tecla posts the key, so F12 is handled after this step returns, and the grid screen
            // it leads to is met by the next step.
            Passos.Tecla(f, Keys.F12);
            return true;
        });

        /// <summary>A step on the loaded grid (rows present, no alert over it); the screen is closed after it.</summary>
        static Func<Form, bool> NaGrade(Action<frm_rent, DataGridView> acao) => Passos.Em<frm_rent>(f =>
        {
            var oGrade = Passos.Controle<DataGridView>(f, "rent_dataGrid");
            // Returning false keeps the step pending, and the timer retries it every 100 ms until
            // the grid has rows and is enabled.
            if (!oGrade.Enabled || oGrade.Rows.Count == 0) return false;
            acao(f, oGrade);
            // Close is posted after any keys acao posted through Tecla, so those keys are handled
            // first; then ShowDialog returns and Passos.Executar ends.
            f.BeginInvoke(new Action(f.Close));
            return true;
        });

        static DataGridViewRow Linha(DataGridView oGrade, string sProduto)
        {
            // Rows are found by product code, not position; a missing code throws, which fails the
            // step and cancels the open dialogs.
            foreach (DataGridViewRow oLinha in oGrade.Rows) if ((string)oLinha.Cells["COD_PRODUTO"].Value == sProduto) return oLinha;
            throw new Exception("sem a linha " + sProduto);
        }

        decimal Pmu(string sProduto)
        {
            // Reads the stored cost straight from the database to check what the screen wrote.
            using (var oCmd = new SqlCommand("SELECT VALOR_PMU FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P AND COD_LOJA = '073'", oBanco.Conexao))
            {
                oCmd.Parameters.AddWithValue("@P", sProduto);
                return Convert.ToDecimal(oCmd.ExecuteScalar());
            }
        }

        /// <summary>Cost per unit, tax and profit per product, from the selected products' prices.</summary>
        [Fact]
        public void RentabilidadePorProduto()
        {
            Passos.Executar(() => new frm_rent().ShowDialog(),
                Seleciona("RENT", "RENTZ"),
                NaGrade((f, oGrade) =>
                {
                    // SEMPRECO falls outside the RENT to RENTZ range, so only two rows load.
                    Assert.Equal(2, oGrade.Rows.Count);
                    // Worked: RENTA costs 8 / 1 = 8.00, tax is 18% of 20 = 3.60, profit is 20 - 8
                    // - 3.60 = 8.40, and 8.40 / 20 = 42%. RENTB costs 12 / 2 = 6.00, is untaxed,
                    // profit is 10 - 6 = 4.00, and 4 / 10 = 40%.
                    var oA = Linha(oGrade, "R731");
                    Assert.Equal(new[] { 8.00m, 3.60m, 8.40m, 42.00m }, new[] { "$ Custo", "$ Imposto", "$ Rentab.", "% Rentab." }.Select(c => Convert.ToDecimal(oA.Cells[c].Value)));
                    var oB = Linha(oGrade, "R732");
                    Assert.Equal(new[] { 6.00m, 0m, 4.00m, 40.00m }, new[] { "$ Custo", "$ Imposto", "$ Rentab.", "% Rentab." }.Select(c => Convert.ToDecimal(oB.Cells[c].Value)));
                }));
        }

        /// <summary>F12 writes only the costs changed in the grid, multiplied back by the pack size.</summary>
        [Fact]
        public void F12GravaOCustoAlteradoPorEmbalagem()
        {
            Passos.Executar(() => new frm_rent().ShowDialog(),
                Seleciona("RENT", "RENTZ"),
                NaGrade((f, oGrade) =>
                {
                    // A cost of 5 a unit for RENTB's pack of 2 must be stored as 10; RENTA,
                    // untouched, must keep 8.
                    Linha(oGrade, "R732").Cells["$ Custo"].Value = 5m;
                    // Keys on the grid screen are sent through OnKeyUp, unlike the selection
                    // screen's default OnKeyDown.
                    Passos.Tecla(f, Keys.F12, "OnKeyUp");
                }));
            Assert.Equal(10m, Pmu("R732"));
            Assert.Equal(8m, Pmu("R731"));
        }

        /// <summary>A cost typed for a product with no sale price yet leaves its profit percentage at zero, as the grid loads it.</summary>
        [Fact]
        public void CustoDeProdutoSemPrecoDeVenda()
        {
            Passos.Executar(() => new frm_rent().ShowDialog(),
                Seleciona("SEMPRECO", "SEMPRECOZ"),
                Passos.Em<frm_rent>(f =>
                {
                    var oGrade = Passos.Controle<DataGridView>(f, "rent_dataGrid");
                    if (!oGrade.Enabled || oGrade.Rows.Count == 0) return false;
                    // Making the cell current gives the validation event below the row and column
                    // of the edited cost.
                    oGrade.CurrentCell = Linha(oGrade, "R733").Cells["$ Custo"];
                    // Worked: a sale price of 0 and a cost of 5 give a profit of 0 - 5 = -5, while
                    // the percentage stays 0 instead of dividing by the zero price.
                    oGrade.CurrentCell.Value = 5m;
                    var oCelula = new DataGridViewCellEventArgs(oGrade.CurrentCell.ColumnIndex, oGrade.CurrentCell.RowIndex);
                    // Invoking the protected OnCellValidated raises CellValidated as if the user
                    // had left the cell; it is posted so it runs after this step returns.
                    oGrade.BeginInvoke(new Action(() => typeof(DataGridView).GetMethod("OnCellValidated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(oGrade, new object[] { oCelula })));
                    return true;
                }),
                NaGrade((f, oGrade) =>
                    Assert.Equal(new[] { -5m, 0m }, new[] { "$ Rentab.", "% Rentab." }.Select(c => Convert.ToDecimal(Linha(oGrade, "R733").Cells[c].Value)))));
        }

        /// <summary>F5 marks the current product; F2, confirmed as "Compra", resets the marked products' cost to their purchase price only.</summary>
        [Fact]
        public void F2ReiniciaOCustoDosMarcadosPelaCompra()
        {
            Passos.Executar(() => new frm_rent().ShowDialog(),
                Seleciona("RENT", "RENTZ"),
                Passos.Em<frm_rent>(f =>
                {
                    var oGrade = Passos.Controle<DataGridView>(f, "rent_dataGrid");
                    if (!oGrade.Enabled || oGrade.Rows.Count == 0) return false;
                    // F5 marks the row of the current cell, so only RENTB is marked.
                    oGrade.CurrentCell = Linha(oGrade, "R732").Cells["Produto"];
                    Passos.Tecla(f, Keys.F5, "OnKeyUp");
                    // F2 opens the confirmation that the next step answers.
                    Passos.Tecla(f, Keys.F2, "OnKeyUp");
                    return true;
                }),
                Passos.Responde("Esta função INICIALIZA o Preço de Custo dos Produtos Marcados ! \n\nConfirma Processamento ?", "Yes"),
                f =>
                {
                    // The Compra button can sit inside a container, so every nested control is
                    // searched; a null result keeps the step waiting for that dialog.
                    var oCompra = Todos(f).OfType<Button>().FirstOrDefault(b => b.Text == "&Compra");
                    if (oCompra == null) return false;
                    oCompra.PerformClick();
                    return true;
                },
                Passos.Responde("Preço de Custo Atualizado!", "OK"));
            // RENTB's cost goes back to its purchase price of 11, while unmarked RENTA keeps 8.
            Assert.Equal(11m, Pmu("R732"));
            Assert.Equal(8m, Pmu("R731"));
        }

        /// <summary>
        /// Depth-first: each control is followed by all of its descendants.
        /// </summary>
        static System.Collections.Generic.IEnumerable<Control> Todos(Control oPai) => oPai.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(Todos(c)));

        /// <summary>No product in the selection, or no store code in the settings, closes the screen with its notice.</summary>
        [Fact]
        public void SemProdutosOuSemBancoAvisaEFecha()
        {
            // "ZZZ" to "ZZZZ" matches no product description.
            Passos.Executar(() => new frm_rent().ShowDialog(),
                Seleciona("ZZZ", "ZZZZ"),
                Passos.Responde("Não foram encontrados registros!", "OK"));
            // With an empty store code, the screen stops before showing the selection screen, so
            // the only step is its notice.
            using (var oSemLoja = new Pasta(oBanco, ""))
            {
                Directory.SetCurrentDirectory(oSemLoja.Caminho);
                Passos.Executar(() => new frm_rent().ShowDialog(),
                    Passos.Responde("Falha na Comunicação com Formulário de seleção", "OK"));
                // Moved back so the empty-store folder is not the current directory when it is
                // deleted.
                Directory.SetCurrentDirectory(oPasta.Caminho);
            }
        }
    }
}
