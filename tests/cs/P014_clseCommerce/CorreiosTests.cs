using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Auxiliares;
using clseCommerce;
using clseCommerce.Forms;
using Tests.P013;
using Tests.P021Banco;
using Tests.P073;
using Xunit;

namespace Tests.P014
{
    /// <summary>The settings screen's Correios box (060 Sistema → eCommerce.Configurar) on a platform whose labels go by post.</summary>
    public class ConfigCorreiosTests : Canal
    {
        const string Ns = "http://cliente.bean.master.sigep.bsb.correios.com.br/";

        public ConfigCorreiosTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.eMagento2)
        {
        }

        static string Resposta(string sOperacao, string sCorpo) =>
            "<ns2:" + sOperacao + "Response xmlns:ns2=\"" + Ns + "\">" + sCorpo + "</ns2:" + sOperacao + "Response>";

        // Job: in edit mode, ticking Correios opens the post-office settings with the stored contract; its Transportador
        // link checks the posting card with SIGEP and lists the contract's services in the carriers' screen; F9 leaves each.
        [Fact]
        public void CorreiosAbreOContratoEOsServicosDoCartao()
        {
            using (var oSigep = new SoapHost())
            {
                oSigep.Responder = sPedido => sPedido.Contains("getStatusCartaoPostagem")
                    ? Resposta("getStatusCartaoPostagem", "<return>Ativo</return>")
                    : Resposta("buscaCliente", "<return><contratos><cartoesPostagem><servicos><codigo>03220</codigo><descricao>SEDEX CONTRATO AG</descricao><id>162022</id></servicos>"
                        + "<servicos><codigo>03298</codigo><descricao>PAC CONTRATO AG</descricao><id>162026</id></servicos></cartoesPostagem><codigoDiretoria>10</codigoDiretoria></contratos></return>");
                Configurar("", oAtivo =>
                {
                    oAtivo.Correio = false;
                    oAtivo.oDadosCorreio.URL = oSigep.Url;
                    oAtivo.oDadosCorreio.CartaoPostagem = "0067599079";
                    oAtivo.oDadosCorreio.IdContrato = "9912208555";
                });
                Executa("UPDATE TB_EMPRESAS SET NRO_CNPJ = '34028316000103' WHERE COD_LOJA = '0001'");
                Publicas.drEmpresa = Ler("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'", "").Rows[0];
                string sCartao = null;
                List<string> lsServicos = null;
                try
                {
                    Passos.Executar(() => oeCommerce.Configurar(),
                        Passos.Em<FormConfigeCommerce>(f =>
                        {
                            // Its Load reads the settings while pumping messages: F12 waits until the screen is shown.
                            if (!P074.Roteiro.Mostrada(f))
                                return false;
                            Passos.Tecla(f, Keys.F12);
                            return true;
                        }),
                        Passos.Em<FormConfigeCommerce>(f =>
                        {
                            CheckBox oCorreios = Passos.Controle<CheckBox>(f, "checkBox005");
                            if (!oCorreios.Enabled)
                                return false;
                            f.BeginInvoke(new Action(() => typeof(CheckBox).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(oCorreios, new object[] { EventArgs.Empty })));
                            return true;
                        }),
                        Passos.Em<FormConfigCorreios>(f =>
                        {
                            // The screen reads its settings while the user waits: the link shows once they are read.
                            if (!P074.Roteiro.Mostrada(f) || !Passos.Controle<LinkLabel>(f, "llbl001").Visible)
                                return false;
                            sCartao = Passos.Controle<TextBox>(f, "TextBox002").Text;
                            LinkLabel oLink = Passos.Controle<LinkLabel>(f, "llbl001");
                            f.BeginInvoke(new Action(() => typeof(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(oLink, new object[] { new LinkLabelLinkClickedEventArgs(null) })));
                            return true;
                        }),
                        Passos.Em<FormConfigTransportador>(f =>
                        {
                            if (!P074.Roteiro.Mostrada(f))
                                return false;
                            lsServicos = Passos.Controle<DataGridView>(f, "dgvTransportador").Rows.Cast<DataGridViewRow>().Select(r => r.Cells["Codigo"].Value + " " + r.Cells["Descricao"].Value).ToList();
                            Passos.Tecla(f, Keys.F9);
                            return true;
                        }),
                        Passos.Em<FormConfigCorreios>(f =>
                        {
                            Passos.Tecla(f, Keys.F9);
                            return true;
                        }),
                        Passos.Em<FormConfigeCommerce>(f =>
                        {
                            // Back in view mode F9 closes the screen; still in edit mode, F12 saves first (clicked again
                            // on the next tick while the screen, still busy after the Correios box, drops it).
                            if (Passos.Controle<ComboBox>(f, "ComboBoxSelecionar").Enabled)
                            {
                                Passos.Tecla(f, Keys.F9);
                                return true;
                            }
                            Passos.Controle<Button>(f, "F12Button").PerformClick();
                            return false;
                        }));
                }
                finally
                {
                    Publicas.drEmpresa = null;
                }
                Assert.Equal("0067599079", sCartao);
                Assert.Equal(new[] { "03220 SEDEX CONTRATO AG", "03298 PAC CONTRATO AG" }, lsServicos);
                Assert.Contains("buscaCliente", oSigep.LastRequest);
            }
        }
    }

    /// <summary>E-Com Plus's administrative function (001 FormAdm → eCommerce.FuncaoAdministrativa): the post-office labels and their lists.</summary>
    public class EtiquetasTests : Canal
    {
        public EtiquetasTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.EComPlus)
        {
        }

        // Job: with the platform's carriers mapped to post-office services, the admin function opens the labels' screen on
        // the last week's orders; Imprimir PLP opens the posting lists' screen with a column per service; F9 leaves each.
        [Fact]
        public void CorreiosAbreAsEtiquetasEAsListasDePostagem()
        {
            Configurar("", oAtivo => oAtivo.Correio = true);
            // The carriers' mapping as the carriers' screen stores it: the platform's carrier, the service's code, name and id.
            Executa("DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_SECAO = 'EComPlus_TRANSPORTADORAS' " +
                    "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, DSC_VALOR, COD_TERMINAL, COD_USUARIO_SISTEMA, DTA_ULT_ALTERACAO) " +
                    "VALUES ('0001', 'EComPlus_TRANSPORTADORAS', 'ECOMM_CODSERV_sedex', '1', '03220-SEDEX CONTRATO AG-162022', '', 'ADMIN', GETDATE())");
            int iColunasEtiquetas = 0;
            string sColunasPlp = null;
            bool bFim = false;
            // The admin function awaits its settings before the screen opens, and goes on on the caller's screen thread.
            Passos.Executar(() =>
                {
                    oeCommerce.FuncaoAdministrativa(Publicas.enumeCommerce.EComPlus);
                    while (!bFim)
                    {
                        Application.DoEvents();
                        Thread.Sleep(20);
                    }
                },
                Passos.Em<FormGerarEtiquetas>(f =>
                {
                    iColunasEtiquetas = Passos.Controle<ListView>(f, "listViewPedidos").Columns.Count;
                    if (iColunasEtiquetas == 0 || !P074.Roteiro.Mostrada(f))
                        return false;
                    Button oBotao = Passos.Controle<Button>(f, "buttonImprimirPLP");
                    f.BeginInvoke(new Action(oBotao.PerformClick));
                    return true;
                }),
                Passos.Em<FormImprimirPLPs>(f =>
                {
                    ListView oLista = Passos.Controle<ListView>(f, "listViewPLPs");
                    if (oLista.Columns.Count == 0 || !P074.Roteiro.Mostrada(f))
                        return false;
                    sColunasPlp = string.Join(";", oLista.Columns.Cast<ColumnHeader>().Select(c => c.Text));
                    Passos.Tecla(f, Keys.F9);
                    return true;
                }),
                Passos.Em<FormGerarEtiquetas>(f =>
                {
                    f.FormClosed += (s, e) => bFim = true;
                    Passos.Tecla(f, Keys.F9);
                    return true;
                }));
            Assert.Equal(15, iColunasEtiquetas);
            Assert.Equal("PLPs;Dt Fechamento;SEDEX CONTRATO AG", sColunasPlp);
        }
    }
}
