/*
 * Two xUnit tests that check results through static state. The first fills an unrelated warning
 * into Avisos.AvisoEnq, picks the third row of FrmEnquadramento's grid and clicks its select
 * button, then reads the chosen bracket back from EnquadramentoSelecionado. The second points
 * BaseDadosBIG at a socket's local port and checks that NegociosSQLServer turns the failed query
 * and the failed command into plain Exceptions.
 */
using System;
using System.Net;
using System.Windows.Forms;
using CadastroCalreLia;
using Tests.P021Banco;
using Xunit;

namespace Tests.P006
{
    public class FrmEnquadramentoTests
    {
        // Job: choosing a tax bracket keeps its number and rates for the rest of the program.
        [Fact]
        public void Selecionar_KeepsTheHighlightedBracketsRates()
        {
            // A non-empty warning is set first so that the empty-string check at the end shows
            // that selecting clears it.
            Avisos.AvisoEnq = "escolha o enquadramento";
            using (var frm = new FrmEnquadramento())
            {
                // The grid is read only after Show, so whatever the form does when it is shown has
                // already run.
                frm.Show();
                var grid = (DataGridView)frm.Controls["grdEnq"];
                Assert.Equal(20, grid.Rows.Count);
                Assert.Equal("De 360.000,01 a 540.000,00", grid.Rows[2].Cells["descricao"].Value);

                // Row index 2 is the third bracket, which is why the number checked below is 3.
                grid.CurrentCell = grid.Rows[2].Cells[0];
                ((Button)frm.Controls["btnSelecionar"]).PerformClick();

                Assert.Equal(DialogResult.OK, frm.DialogResult);
            }
            Assert.Equal(3, EnquadramentoSelecionado.Numero);
            Assert.Equal(6.84, EnquadramentoSelecionado.Aliquota);
            Assert.Equal(0.27, EnquadramentoSelecionado.IRPJ);
            Assert.Equal(2.33, EnquadramentoSelecionado.ICMS);
            Assert.Equal("", Avisos.AvisoEnq);
        }
    }

    public class NegociosTests
    {
        // A database failure reaches the caller as a plain Exception with the wrapper's text.
        [Fact]
        public void SqlServer_FailureIsRewrapped()
        {
            var oFechada = StandIn.PortaFechada();
            // SQL Server takes "host,port" in the server name, so the connection goes to the
            // socket's own port on the loopback address.
            BaseDadosBIG.IP = "127.0.0.1," + ((IPEndPoint)oFechada.LocalEndPoint).Port;
            BaseDadosBIG.nomeBase = "Laudo";
            BaseDadosBIG.usuario = "sa";
            BaseDadosBIG.senha = "x";
            var neg = new NegociosSQLServer();

            // Assert.Throws matches the exact type, so an exception of a derived type that reaches
            // the caller without being wrapped fails here.
            var e1 = Assert.Throws<Exception>(() => neg.ExecutaSelect("SELECT 1"));
            Assert.StartsWith("Não foi possível executar comando. Detalhe: ", e1.Message);
            var e2 = Assert.Throws<Exception>(() => neg.ExecultaComandoSQL("DELETE FROM PRODUTO"));
            Assert.StartsWith("Não foi possível executar comando SQL. Detalhe: ", e2.Message);
            // The socket is closed only after both calls, so the port stays held by it for the
            // whole test.
            oFechada.Close();
        }
    }
}
