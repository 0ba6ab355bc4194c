/*
 * Opens the stock-report picker FrmEscolha modally and answers each dialog it opens through Passos
 * steps, each step tied to one form type and given in the order the screens appear. Report steps
 * read the viewer's text, and the tests compare its lines with the rows seeded for store 030. The
 * constructor seeds the store, products E301 and E302 and their lots, then makes a Pasta working
 * folder for the store, moves the current directory and culture and calls
 * ProPublicas.VerDadosInicial. That call's connection and store code go into GenericCommand and
 * ProPublicas.sCodLoja. Dispose closes the connection and restores the folder, the culture and the
 * Pasta.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Almevik;
using Conexao;
using Estoque_Imprime;
using Microsoft.Reporting.WinForms;
using Tests.P020;
using Tests.P066;
using Tests.P073;
using Xunit;

namespace Tests.P030
{
    /// <summary>
    /// The stock reports as 060 FormEstoque's Imprime opens them (new FrmEscolha, ShowDialog) once the
    /// program has connected from a working folder whose Dados.cfg points at the stand-in (store 030).
    /// </summary>
    public class EstoqueImprimeTests : IClassFixture<Banco>, IDisposable
    {
        /// <summary>
        /// Shared by all tests of the class, so the constructor seeds it again for each test.
        /// </summary>
        readonly Banco oBanco;
        readonly Pasta oPasta;
        /// <summary>
        /// Captured before the constructor changes directory, so Dispose can go back to it.
        /// </summary>
        readonly string sAnterior = Directory.GetCurrentDirectory();
        readonly CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;

        public EstoqueImprimeTests(Banco oFixture)
        {
            oBanco = oFixture;
            // The store row is added only when it is missing, while products E30% and store 030's
            // lots are deleted and inserted again, so each test starts from the same stock. E301
            // has two active L1 lots of 3 and 2 with the same expiry; E302's L2 is inactive (I)
            // and its L3 expires in a later month. IDE_CASAS_VALOR 2 and IDE_CASAS_QUANTIDADE 0
            // reappear in the reports as iCasasVlr | 2 and iCasasQtd | 0.
            Pasta.Executar(oBanco.Conexao,
                "IF NOT EXISTS (SELECT 1 FROM TB_EMPRESAS WHERE COD_LOJA = '030') " +
                "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, DTA_FATURAMENTO) VALUES ('030', 'FILIAL 30', 'M', 'SP', 0, 2, @FAT) " +
                "DELETE FROM TB_LOTE WHERE COD_LOJA = '030' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO LIKE 'E30%' " +
                "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO LIKE 'E30%' " +
                "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('E301', 'VENCA AMOXICILINA') " +
                "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO) VALUES ('E302', 'VENCB XAROPE', 'ACETILCISTEINA') " +
                "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, VALOR_PMU, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('E301', '030', 12.5, 6, 7, 'A'), ('E302', '030', 9.9, 4, 0, 'A') " +
                "INSERT INTO TB_LOTE (COD_PRODUTO, COD_LOJA, NRO_LOTE, DTA_VENCIMENTO, QTA_LOTE, STATUS_LOTE) VALUES " +
                "('E301', '030', 'L1', '20240410', 3, 'A'), ('E301', '030', 'L1', '20240410', 2, 'A'), ('E302', '030', 'L2', '20240420', 4, 'I'), ('E302', '030', 'L3', '20240520', 6, 'A')",
                "@FAT", new DateTime(2024, 4, 30));
            oPasta = new Pasta(oBanco, "030");
            // VerDadosInicial reads its settings from the current directory, so it must point at
            // the store's folder before the call.
            Directory.SetCurrentDirectory(oPasta.Caminho);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            object oCn = null;
            var oServer = new Util.Server();
            string sLoja = "";
            bool bVerifica = true;
            // Fills oCn with the opened connection and sLoja with the store code through the ref
            // parameters; a false result fails the test before any report is tried.
            Assert.True(ProPublicas.VerDadosInicial(null, ref oServer, ref oCn, false, false, ref sLoja, ref bVerifica));
            GenericCommand.GenericConnection = oCn;
            ProPublicas.sCodLoja = sLoja;
        }

        public void Dispose()
        {
            (GenericCommand.GenericConnection as IDisposable)?.Dispose();
            // Restored after the connection is closed and before the Pasta folder is removed,
            // since the folder can't be deleted while it is the current directory.
            Directory.SetCurrentDirectory(sAnterior);
            Thread.CurrentThread.CurrentCulture = oCultura;
            oPasta.Dispose();
        }

        /// <summary>Clicks the picker's button once the step has returned (the report opens as a dialog).</summary>
        static Func<Form, bool> Escolhe(string sBotao) => Passos.Em<FrmEscolha>(f =>
        {
            var oBotao = Passos.Controle<Button>(f, sBotao);
            // The click is queued with BeginInvoke; a direct click would not return until the
            // report's dialog closed.
            f.BeginInvoke(new Action(oBotao.PerformClick));
            return true;
        });

        /// <summary>The period dialog answered with sDe to sAte and Enter.</summary>
        static Func<Form, bool> Periodo(string sDe, string sAte) => Passos.Em<TorneRia.Formdat001>(f =>
        {
            f.InicioMaskedTextBox.Text = sDe;
            f.FinalMaskedTextBox.Text = sAte;
            // Enter in the final date confirms the dialog.
            Passos.Tecla(f.FinalMaskedTextBox, Keys.Enter);
            return true;
        });

        /// <summary>Reads the viewer's text into sTexto and closes the report.</summary>
        static Func<Form, bool> Relatorio(Action<string> acao) => Passos.Em<FormProdVenc>(f =>
        {
            // The viewer's first child control holds the rendered text, with lines split by
            // newlines and cells by " | ", as the asserts split it.
            acao(Passos.Controle<ReportViewer>(f, "reportViewer1").Controls[0].Text);
            // Closing is queued, so the step returns before the form goes away.
            f.BeginInvoke(new Action(f.Close));
            return true;
        });

        /// <summary>The selection screen's step: products from sDe to sAte, confirmed with F12.</summary>
        static Func<Form, bool> Seleciona(string sDe, string sAte) => Passos.Em<Sel001.FrmSel001>(f =>
        {
            Passos.Controle<Control>(f, "DescricaodeTextBox").Text = sDe;
            Passos.Controle<Control>(f, "descricaoateTextBox").Text = sAte;
            Passos.Tecla(f, Keys.F12);
            return true;
        });

        /// <summary>A report line with its amounts at two places (the stand-in shows them at the query's scale).</summary>
        static string Valores(string sLinha) => string.Join(" | ", sLinha.Split(new[] { " | " }, StringSplitOptions.None).Select(c => c.Contains(",") && decimal.TryParse(c, out decimal d) ? d.ToString("0.00") : c));

        /// <summary>
        /// The last step in every chain: closing the picker ends ShowDialog, so Executar can
        /// return.
        /// </summary>
        static Func<Form, bool> Fecha => Passos.Em<FrmEscolha>(f => { f.BeginInvoke(new Action(f.Close)); return true; });

        /// <summary>Active lots expiring in the period, summed per product, date and lot, with the store's name.</summary>
        [Fact]
        public void ProdutosVencidos()
        {
            string sTexto = null;
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("VencidosButton"), Periodo("01/04/2024", "30/04/2024"), Relatorio(s => sTexto = s), Fecha);
            // E301's two L1 lots of 3 and 2 share an expiry date and are summed to 5,00; E302's
            // inactive L2 and its L3 outside the period are left out.
            Assert.Equal(new[] { "sLoja | FILIAL 30", "COD_PRODUTO | DSC_PRODUTO | QTA_LOTE | DTA_VENCIMENTO | NRO_LOTE", "E301 | VENCA AMOXICILINA | 5,00 | 10/04/2024 00:00:00 | L1" },
                sTexto.Split(new[] { Environment.NewLine }, StringSplitOptions.None));
        }
    
        /// <summary>Benefit-program sales of the period, one line per sale and program, with the program's share paid as
        /// payment type 5; items without a program, other stores and other days stay out.</summary>
        [Fact]
        public void VendasPbm()
        {
            // Sale 3001 has two program F items and a type 5 payment of 12. Sale 3002 has one item
            // with no program, which is left out, and one under E. Sale 3003 falls outside the
            // period. Budget 9001 gives 3001 its authorisation AUT77.
            Pasta.Executar(oBanco.Conexao,
                "DELETE FROM TB_VENDAS WHERE COD_LOJA = '030' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '030' DELETE FROM TB_ORCAMENTOS WHERE COD_LOJA = '030' " +
                "DELETE FROM TB_PAGAMENTOS WHERE COD_LOJA = '030' DELETE FROM TB_TITULO_FINANCEIRO WHERE COD_LOJA = '030' DELETE FROM TB_PBM WHERE COD_PBM IN ('F', 'E') " +
                "INSERT INTO TB_PBM (COD_PBM, DSC_PBM) VALUES ('F', 'FARMACIA POPULAR'), ('E', 'EPHARMA') " +
                "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, NRO_ORCAMENTO, DTA_ORCAMENTO) VALUES ('3001', @V1, '030', 'F', '9001', @O1) " +
                "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA) VALUES ('3002', @V2, '030', 'F'), ('3003', @V3, '030', 'F') " +
                "INSERT INTO TB_ORCAMENTOS (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, STS_ORCAMENTO, NRO_AUTORIZACAO) VALUES ('9001', @O1, '030', 'F', 'AUT77') " +
                "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, COD_ADMINISTRADOR, VLR_ITEM, QTD_PEDIDO, VLR_DESC_TOTAL, VLR_LIQUIDO) VALUES " +
                "('030', 'E301', '3001', 'V', @V1, 1, 'F', 10, 2, 5, 15), ('030', 'E302', '3001', 'V', @V1, 2, 'F', 8, 1, 0, 8), ('030', 'E302', '3002', 'V', @V2, 1, '', 8, 1, 0, 8), " +
                "('030', 'E301', '3002', 'V', @V2, 2, 'E', 10, 1, 1, 9), ('030', 'E301', '3003', 'V', @V3, 1, 'F', 10, 1, 0, 10) " +
                "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO) VALUES ('3001', '030', @V1, 1, 5, 12), ('3001', '030', @V1, 2, 1, 11) " +
                "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, COD_RELACIONADO, DTA_TITULO_FINANCEIRO, NRO_PARCELA_ATUAL, COD_LOJA, NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, VLR_TITULO) VALUES ('T1', 'C1', @V1, 1, '030', '3001', @V1, 1, 12), ('T2', 'C1', @V1, 1, '030', '3001', @V1, 2, 11)",
                "@V1", new DateTime(2024, 4, 10, 10, 0, 0), "@O1", new DateTime(2024, 4, 10, 9, 50, 0), "@V2", new DateTime(2024, 4, 12, 15, 30, 0), "@V3", new DateTime(2024, 5, 2, 8, 0, 0));
            string sTexto = null;
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("PbmButton"), Periodo("01/04/2024", "30/04/2024"), Relatorio(s => sTexto = s), Fecha);
            var aLinhas = sTexto.Split(new[] { Environment.NewLine }, StringSplitOptions.None);
            // The first four lines are the report's parameters: decimal places and the period.
            Assert.Equal(new[] { "iCasasVlr | 2", "iCasasQtd | 0", "DtaInicial | 01/04/2024", "DtaFinal | 30/04/2024" }, aLinhas.Take(4));
            // Lines after the first six, with amounts set to two places. For 3001 the gross is 10
            // × 2 + 8 × 1 = 28, the discount 5, the net 15 + 8 = 23, the program share paid as
            // type 5 is 12 and the rest is 23 − 12 = 11. For 3002 only the E item counts: 10, 1,
            // 9, nothing as type 5, 9.
            Assert.Equal(new[] { "030 | FILIAL 30 | 12/04/2024 | 3002 |  | E | EPHARMA | 10,00 | 1,00 | 9,00 | 0,00 | 9,00",
                                 "030 | FILIAL 30 | 10/04/2024 | 3001 | AUT77 | F | FARMACIA POPULAR | 28,00 | 5,00 | 23,00 | 12,00 | 11,00" }, aLinhas.Skip(6).Select(Valores));
        }

        /// <summary>The selected products of the store, ordered by technical description where there is one, else by description.</summary>
        [Fact]
        public void ListaDeProdutos()
        {
            string sTexto = null;
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("ProdutosButton"), Seleciona("VENC", "VENCZ"), Relatorio(s => sTexto = s), Fecha);
            var aLinhas = sTexto.Split(new[] { Environment.NewLine }, StringSplitOptions.None);
            Assert.Equal(new[] { "iCasasVlr | 2", "iCasasQtd | 0" }, aLinhas.Take(2));
            // E302 sorts by its technical description ACETILCISTEINA, which comes before E301's
            // plain description VENCA AMOXICILINA, so E302 is listed first; the first four cells
            // are trimmed before comparing.
            Assert.Equal(new[] { "E302 | VENCB XAROPE | ACETILCISTEINA | ", "E301 | VENCA AMOXICILINA |  | " }, aLinhas.Skip(4).Select(l => string.Join(" | ", l.Split('|').Take(4).Select(c => c.Trim()))));
        }
    
        /// <summary>The service-level queries run on the store's products (period, then a selection with its days); the
        /// code adds no row to the report's table, so the screen opens with no data bound to the viewer.</summary>
        [Fact]
        public void NivelDeServico()
        {
            // Stays −1 if the viewer step never runs, which then fails the final assert.
            int iFontes = -1;
            // The service-level chain is the period dialog, then the selection screen with its
            // days filled, then the product range confirmed with F12.
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("NivelButton"),
                Passos.Em<FormDat002>(f => { f.InicioMaskedTextBox.Text = "01/04/2024"; f.FinalMaskedTextBox.Text = "30/04/2024"; Passos.Tecla(f.FinalMaskedTextBox, Keys.Enter); return true; }),
                Passos.Em<Sel001.FrmSel001>(f => { Passos.Controle<Control>(f, "DiasNVdaTextBox").Text = "30"; Passos.Controle<Control>(f, "DiasCpaTextBox").Text = "30"; return true; }),
                Seleciona("VENC", "VENCZ"),
                Passos.Em<FormProdVenc>(f =>
                {
                    Assert.Equal("Relatório Nivel Serviço", f.Text);
                    // Read before closing, while the viewer still holds whatever sources the code
                    // attached.
                    iFontes = Passos.Controle<ReportViewer>(f, "reportViewer1").LocalReport.DataSources.Count;
                    f.BeginInvoke(new Action(f.Close));
                    return true;
                }), Fecha);
            // No data source was bound to the viewer.
            Assert.Equal(0, iFontes);
        }

        /// <summary>A period without lots and a selection without products: each report says so and closes; a cancelled
        /// period (F9) closes the report at once.</summary>
        [Fact]
        public void SemDadosAvisaEFecha()
        {
            // Each empty report shows its message, which Responde answers with OK, and the picker
            // comes back for the next button; on the PBM period, F9 gets focus and is clicked to
            // cancel, and the chain goes straight on to closing the picker.
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("VencidosButton"), Periodo("01/01/2023", "31/01/2023"), Passos.Responde("Não Há Dados Para Esta Consulta !", "OK"),
                Escolhe("ProdutosButton"), Seleciona("ZZZ", "ZZZZ"), Passos.Responde("Não Há Dados Para Esta Consulta !", "OK"),
                Escolhe("PbmButton"), Passos.Em<TorneRia.Formdat001>(f => { var oF9 = Passos.Controle<Button>(f, "F9Button"); oF9.Focus(); oF9.PerformClick(); return true; }),
                Fecha);
        }
    }
}
