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
        readonly Banco oBanco;
        readonly Pasta oPasta;
        readonly string sAnterior = Directory.GetCurrentDirectory();
        readonly CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;

        public EstoqueImprimeTests(Banco oFixture)
        {
            oBanco = oFixture;
            Pasta.Executar(oBanco.Conexao,
                "IF NOT EXISTS (SELECT 1 FROM TB_EMPRESAS WHERE COD_LOJA = '030') " +
                "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, DTA_FATURAMENTO) VALUES ('030', 'FILIAL 30', 'M', 'SP', 0, 2, @FAT) " +
                "DELETE FROM TB_LOTE WHERE COD_LOJA = '030' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO LIKE 'E30%' " +
                "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('E301', 'VENCA AMOXICILINA'), ('E302', 'VENCB XAROPE') " +
                "INSERT INTO TB_LOTE (COD_PRODUTO, COD_LOJA, NRO_LOTE, DTA_VENCIMENTO, QTA_LOTE, STATUS_LOTE) VALUES " +
                "('E301', '030', 'L1', '20240410', 3, 'A'), ('E301', '030', 'L1', '20240410', 2, 'A'), ('E302', '030', 'L2', '20240420', 4, 'I'), ('E302', '030', 'L3', '20240520', 6, 'A')",
                "@FAT", new DateTime(2024, 4, 30));
            oPasta = new Pasta(oBanco, "030");
            Directory.SetCurrentDirectory(oPasta.Caminho);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            object oCn = null;
            var oServer = new Util.Server();
            string sLoja = "";
            bool bVerifica = true;
            Assert.True(ProPublicas.VerDadosInicial(null, ref oServer, ref oCn, false, false, ref sLoja, ref bVerifica));
            GenericCommand.GenericConnection = oCn;
            ProPublicas.sCodLoja = sLoja;
        }

        public void Dispose()
        {
            Directory.SetCurrentDirectory(sAnterior);
            Thread.CurrentThread.CurrentCulture = oCultura;
            oPasta.Dispose();
        }

        /// <summary>Clicks the picker's button once the step has returned (the report opens as a dialog).</summary>
        static Func<Form, bool> Escolhe(string sBotao) => Passos.Em<FrmEscolha>(f =>
        {
            var oBotao = Passos.Controle<Button>(f, sBotao);
            f.BeginInvoke(new Action(oBotao.PerformClick));
            return true;
        });

        /// <summary>The period dialog answered with sDe to sAte and Enter.</summary>
        static Func<Form, bool> Periodo(string sDe, string sAte) => Passos.Em<TorneRia.Formdat001>(f =>
        {
            f.InicioMaskedTextBox.Text = sDe;
            f.FinalMaskedTextBox.Text = sAte;
            Passos.Tecla(f.FinalMaskedTextBox, Keys.Enter);
            return true;
        });

        /// <summary>Reads the viewer's text into sTexto and closes the report.</summary>
        static Func<Form, bool> Relatorio(Action<string> acao) => Passos.Em<FormProdVenc>(f =>
        {
            acao(Passos.Controle<ReportViewer>(f, "reportViewer1").Controls[0].Text);
            f.BeginInvoke(new Action(f.Close));
            return true;
        });

        static Func<Form, bool> Fecha => Passos.Em<FrmEscolha>(f => { f.BeginInvoke(new Action(f.Close)); return true; });

        /// <summary>Active lots expiring in the period, summed per product, date and lot, with the store's name.</summary>
        [Fact]
        public void ProdutosVencidos()
        {
            string sTexto = null;
            Passos.Executar(() => new FrmEscolha().ShowDialog(),
                Escolhe("VencidosButton"), Periodo("01/04/2024", "30/04/2024"), Relatorio(s => sTexto = s), Fecha);
            Assert.Equal(new[] { "sLoja | FILIAL 30", "COD_PRODUTO | DSC_PRODUTO | QTA_LOTE | DTA_VENCIMENTO | NRO_LOTE", "E301 | VENCA AMOXICILINA | 5,00 | 10/04/2024 00:00:00 | L1" },
                sTexto.Split(new[] { Environment.NewLine }, StringSplitOptions.None));
        }
    }
}
