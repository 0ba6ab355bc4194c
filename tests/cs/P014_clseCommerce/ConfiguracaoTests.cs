using System;
using System.Data.SqlClient;
using System.Threading;
using System.Windows.Forms;
using Auxiliares;
using clseCommerce;
using clseCommerce.Forms;
using Tests.P021Banco;
using Tests.P073;
using Xunit;

namespace Tests.P014
{
    /// <summary>The settings screen (060 Sistema → eCommerce.Configurar) of a store whose first platform has no fields of its own.</summary>
    public class ConfiguracaoTests : Canal
    {
        public ConfiguracaoTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.EComPlus)
        {
        }

        // Job: Magento 2 chosen after E-Com Plus, F12 lets its fields be typed (clicked on the display); Venda shows the
        // default seller's field; F9 leaves the edit.
        [Fact]
        public void OutraPlataformaRecebeOsCamposDigitados()
        {
            Executa("INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES ('01', 'eMagento2', 'A', '0001', GETDATE())");
            Assert.True(oeCommerce.Ativo());
            string sDigitado = null;
            Action<Form, string, string> Digita = (f, sCampo, sTexto) =>
            {
                TextBox oCampo = Passos.Controle<TextBox>(f, sCampo);
                Teclado.Clica(oCampo, oCampo.ClientRectangle);
                Teclado.Digita(f, sTexto);
            };
            Passos.Executar(() => oeCommerce.Configurar(),
                Passos.Em<FormConfigeCommerce>(f =>
                {
                    if (!P074.Roteiro.Mostrada(f))
                        return false;
                    ComboBox oPlataformas = Passos.Controle<ComboBox>(f, "ComboBoxSelecionar");
                    Assert.Equal("EComPlus", oPlataformas.Text);
                    oPlataformas.SelectedIndex = 1;
                    Teclado.Tecla(f, "F12");
                    return true;
                }),
                Passos.Em<FormConfigeCommerce>(f =>
                {
                    Digita(f, "TextBox001", "http://loja.local");
                    CheckBox oVenda = Passos.Controle<CheckBox>(f, "checkBox004");
                    Teclado.Clica(oVenda, oVenda.ClientRectangle);
                    Digita(f, "TextBox005", "22");
                    sDigitado = Passos.Controle<TextBox>(f, "TextBox001").Text + "|" + oVenda.Checked + "|" + Passos.Controle<TextBox>(f, "TextBox005").Text;
                    Passos.Tecla(f, Keys.F9);
                    return true;
                }),
                Passos.Responde("Os Dados Alterados Serão Ignorados !\nConfirma ?", "Yes"),
                Passos.Em<FormConfigeCommerce>(f =>
                {
                    // Once the cancelled edit is redrawn in view mode (the platforms' choice enabled again).
                    if (!Passos.Controle<ComboBox>(f, "ComboBoxSelecionar").Enabled)
                        return false;
                    Passos.Tecla(f, Keys.F9);
                    return true;
                }));
            Assert.Equal("http://loja.local|True|22", sDigitado);
        }

        // Job: Magento 2's URL and the worker's TimeOut typed in edit mode and F12 pressed on the display: the settings are
        // saved, the "Gravando Dados !" notice closes, the screen is back in view mode showing them, and F9 on the display
        // leaves it; a worker's object as 078 makes it reads the TimeOut with the active platforms.
        [Fact]
        public void F12GravaEATelaSegueUsavel()
        {
            Executa("INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES ('01', 'eMagento2', 'A', '0001', GETDATE())");
            Assert.True(oeCommerce.Ativo());
            string sMostrado = null;
            int iEspera = 0;
            Func<bool> bGravado = () =>
            {
                using (SqlConnection oCn = oBanco.Conectar(StandIn.Loja))
                    return Convert.ToInt32(new SqlCommand("SELECT COUNT(*) FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'URL' AND DSC_VALOR = 'http://loja.local'", oCn).ExecuteScalar()) > 0;
            };
            Passos.Executar(() => oeCommerce.Configurar(),
                Passos.Em<FormConfigeCommerce>(f =>
                {
                    if (!P074.Roteiro.Mostrada(f))
                        return false;
                    Passos.Controle<ComboBox>(f, "ComboBoxSelecionar").SelectedIndex = 1;
                    Teclado.Tecla(f, "F12");
                    return true;
                }),
                Passos.Em<FormConfigeCommerce>(f =>
                {
                    TextBox oCampo = Passos.Controle<TextBox>(f, "TextBox001");
                    Teclado.Clica(oCampo, oCampo.ClientRectangle);
                    Teclado.Digita(f, "http://loja.local");
                    TextBox oTempo = Passos.Controle<TextBox>(f, "textBoxTimeOut");
                    Teclado.Clica(oTempo, oTempo.ClientRectangle);
                    Teclado.Tecla(f, "Home", "shift+End");
                    Teclado.Digita(f, "15");
                    // Typed once the step has returned, so that the run's watch still ticks while the save's notice is up.
                    f.BeginInvoke(new Action(() => Teclado.Tecla(f, "F12")));
                    return true;
                }),
                oTopo =>
                {
                    // Once the save is written and its notice has come and gone: the screen, enabled in view mode, stays on
                    // top for half a second (while the notice is up, it is the form on top).
                    if (!(oTopo is FormConfigeCommerce f) || !f.Enabled || !Passos.Controle<ComboBox>(f, "ComboBoxSelecionar").Enabled || !bGravado())
                    {
                        iEspera = 0;
                        return false;
                    }
                    if (++iEspera < 5)
                        return false;
                    sMostrado = Passos.Controle<TextBox>(f, "TextBox001").Text;
                    Teclado.Tecla(f, "F9");
                    return true;
                });
            Assert.Equal("http://loja.local", sMostrado);
            eCommerce oLido = new eCommerce { ConectarEm = Auxiliar.TipoConexao.ADM };
            Assert.True(oLido.Ativo());
            Assert.Equal(15, oLido.SecondsTimeOut);
            Assert.Equal("http://loja.local", oLido.Ativos[oLido.DadosConfiguracao(Publicas.enumeCommerce.eMagento2, "R")].URL);
        }
    }
}
