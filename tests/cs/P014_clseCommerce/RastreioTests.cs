/*
 * Runs NAPP's administrative screen, which blocks in its own modal loop, while a WinForms timer
 * watches the topmost visible form and sends keys. A sale prepared as sold and paid must appear in
 * the tracking list. F5 on it opens the tracking data, whose dispatch date is read before F9
 * closes it, and a second F9 closes the list. iPasso records how far the sequence got, iTiques
 * counts ticks for a timeout, and the inserted rows are deleted in finally.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Auxiliares;
using clseCommerce.Forms;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>NAPP's administrative function (001 FormAdm → eCommerce.FuncaoAdministrativa): the tracking and delivery list.</summary>
    public class RastreioTests : Canal
    {
        /// <summary>
        /// NAPP is the platform whose configuration and sales the screen reads.
        /// </summary>
        public RastreioTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.NAPP)
        {
        }

        // Job: a paid, sold order of the platform is listed; F5 opens its tracking data (FormDadosRastreio), F9 leaves
        // it without sending, and F9 closes the list.
        [Fact]
        public void FuncaoAdministrativa_ListaOPedidoEAbreSeuRastreio()
        {
            Configurar("/v2/", oAtivo => { oAtivo.Token = Token; oAtivo.Venda = true; });
            // A random budget number, e.g. "R48213", keeps this run's rows apart from other rows.
            // The same number is used for the deletes at the end.
            string sOrcamento = "R" + new Random().Next(10000, 99999);
            // The e-commerce header (status 'Q', platform as NAPP's description) and a TB_VENDAS
            // row with the same number and date make the order a sold one.
            Executa("INSERT INTO TB_ECOMC (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, COD_ECOMMERCE, NRO_ECOMMERCE, IDE_PEDIDO, VLR_VENDA, STS_ECOMMERCE, IDE_RECIBO_PEDIDO) " +
                    "VALUES ('0001', @ORC, @DIA, @CANAL, 'P900', '900', 26, 'Q', 'REC900') " +
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, NRO_ORCAMENTO, DTA_ORCAMENTO) VALUES (@ORC, GETDATE(), '0001', 'A', @ORC, @DIA)",
                    "@ORC", sOrcamento, "@DIA", DateTime.Today, "@CANAL", Publicas.EnumDescription(Publicas.enumeCommerce.NAPP));
            string sLista = null, sDespacho = null;
            int iPasso = 0, iTiques = 0, iEspera = 0;
            // Each key goes in after the tick has returned, so the dialog it opens runs its own loop and the timer goes on.
            using (var oTimer = new Timer { Interval = 200 })
            {
                oTimer.Tick += (s, e) =>
                {
                    // The last visible open form is the one on top.
                    Form oTopo = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible);
                    // About 300 ticks at 200 ms, roughly 60 s, without finishing: iTiques becomes
                    // 10000 + the current step, and every modal form is cancelled from the top
                    // down so FuncaoAdministrativa returns.
                    if (++iTiques > 300 && iTiques < 10000)
                    {
                        iTiques = 10000 + iPasso;
                        foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).Reverse().ToList())
                            f.DialogResult = DialogResult.Cancel;
                    }
                    else if (iPasso == 0 && oTopo is FormRastreioEntrega)
                    {
                        iPasso = 1;
                        DataGridView oGrade = oTopo.Controls.OfType<DataGridView>().Single();
                        // The values of the nro_ecommerce column, joined by ';'. "P900" alone
                        // means this order is the only row listed.
                        sLista = string.Join(";", oGrade.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["nro_ecommerce"].Value));
                        oTopo.BeginInvoke(new Action(() => Teclado.Tecla(oTopo, "F5")));
                    }
                    else if (iPasso == 1 && oTopo is FormDadosRastreio)
                    {
                        iPasso = 2;
                        // The dispatch date-hour mask, asserted later to begin with today's date.
                        sDespacho = oTopo.Controls.Find("MaskedTextBoxDataHoraDespacho", true)[0].Text;
                        oTopo.BeginInvoke(new Action(() => Teclado.Tecla(oTopo, "F9")));
                    }
                    else if (iPasso == 2 && oTopo is FormRastreioEntrega && ++iEspera > 5)
                    {
                        // The list, back on top once the data's screen has closed, is left with F9.
                        iPasso = 3;
                        oTopo.BeginInvoke(new Action(() => Teclado.Tecla(oTopo, "F9")));
                    }
                };
                // Started before the call, because FuncaoAdministrativa does not return until its
                // forms close.
                oTimer.Start();
                try
                {
                    oeCommerce.FuncaoAdministrativa(Publicas.enumeCommerce.NAPP);
                }
                finally
                {
                    Executa("DELETE FROM TB_VENDAS WHERE NRO_VENDA = @ORC DELETE FROM TB_ECOMC WHERE NRO_ORCAMENTO = @ORC", "@ORC", sOrcamento);
                }
            }
            // On timeout, iTiques − 10000 gives the step the screen stopped at.
            Assert.True(iTiques < 10000, "parado no passo " + (iTiques - 10000));
            Assert.Equal(3, iPasso);
            Assert.Equal("P900", sLista);
            Assert.StartsWith(DateTime.Today.ToString("dd/MM/yyyy"), sDespacho);
        }
    }
}
