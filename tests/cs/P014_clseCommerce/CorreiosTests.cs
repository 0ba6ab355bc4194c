using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Almevik;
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
        public ConfigCorreiosTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.eMagento2)
        {
        }

        // Job: in edit mode, ticking Correios opens the post-office settings with the stored contract; its Transportador
        // link checks the posting card with SIGEP and lists the contract's services in the carriers' screen; F9 leaves each.
        [Fact]
        public void CorreiosAbreOContratoEOsServicosDoCartao()
        {
            using (var oSigep = new Sigep())
            {
                Configurar("", oAtivo =>
                {
                    oAtivo.Correio = false;
                    oAtivo.oDadosCorreio.URL = oSigep.Url;
                    oAtivo.oDadosCorreio.CartaoPostagem = "0067599079";
                    oAtivo.oDadosCorreio.IdContrato = "9912208555";
                    oAtivo.oDadosCorreio.Usuario = "sigep";
                    oAtivo.oDadosCorreio.Senha = "sigep";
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
                Assert.Equal(new[] { "04162 SEDEX CONTRATO AGENCIA", "04669 PAC CONTRATO AGENCIA" }, lsServicos);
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

    /// <summary>VTEX's administrative function (001 FormAdm → eCommerce.FuncaoAdministrativa): post-office labels and the posting list, through the SIGEP stand-in.</summary>
    public class EtiquetasVtexTests : Canal
    {
        public EtiquetasVtexTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.VTEX)
        {
        }

        // Job: a paid order sent by a mapped carrier is listed; ticked, Etiqueta asks SIGEP for a label of the carrier's
        // service and stores it with its check digit; PLP closes the posting list of the labelled order and stores its id.
        [Fact]
        public void EtiquetaEListaDePostagemDoPedido()
        {
            using (var oSigep = new Sigep())
            {
                Configurar("/vtex/api/", oAtivo =>
                {
                    oAtivo.Correio = true;
                    oAtivo.oDadosCorreio = new eCommerce.eCommerceAtivos.Correios("0067599079", "08082650", "10x11x16", "9912208555", 0, "10", "sigep", oSigep.Url, "sigep");
                });
                string sOrc = "E" + new Random().Next(10000, 99999);
                Executa("UPDATE TB_EMPRESAS SET NRO_CNPJ = '34028316000103', DSC_RAZAO_SOCIAL = 'FARMACIA CENTRO LTDA', DSC_ENDERECO = 'RUA A', NRO_IMOVEL = '10', " +
                        "DSC_BAIRRO = 'CENTRO', NRO_CEP = '01001000', DSC_MUNICIPIO = 'SAO PAULO' WHERE COD_LOJA = '0001' " +
                        "DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_SECAO = 'VTEX_TRANSPORTADORAS' " +
                        "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, DSC_VALOR, COD_TERMINAL, COD_USUARIO_SISTEMA, DTA_ULT_ALTERACAO) " +
                        "VALUES ('0001', 'VTEX_TRANSPORTADORAS', 'ECOMM_CODSERV_sedex', '1', '04162-SEDEX CONTRATO AGENCIA-124884', '', 'ADMIN', GETDATE()) " +
                        "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE, CNPJ_CPF, NRO_CEP, NOME_LOGRADOURO, NRO_IMOVEL, COMPLEMENTO, BAIRRO, MUNICIPIO, UF, NRO_DDD, NRO_FONE) " +
                        "VALUES (@ORC, 'MARIA DA SILVA', 'MARIA', 1, @DIA, 'N', '', 'A', '12345678909', '20040020', 'AVENIDA RIO BRANCO', '1', '', 'CENTRO', 'RIO DE JANEIRO', 'RJ', '21', '22223333') " +
                        "INSERT INTO TB_ECOMC (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, COD_ECOMMERCE, NRO_ECOMMERCE, IDE_PEDIDO, VLR_VENDA, VLR_ITENS, VLR_DESCONTOS, VLR_FRETE, STS_ECOMMERCE) " +
                        "VALUES ('0001', @ORC, @DIA, @CANAL, @ORC, @ORC, 26, 26, 0, 0, 'Q') " +
                        "INSERT INTO TB_ECOMD (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, COD_ECOMMERCE, NRO_ECOMMERCE, COD_PRODUTO, QTD_PRODUTO, VLR_VENDA, QTD_PESO, DSC_TRANSPORTADORA, IDE_TRANSPORTADORA, STS_ECOMMERCE, IDE_PRODUTO) " +
                        "VALUES ('0001', @ORC, @DIA, @CANAL, @ORC, '7891000100103', 2, 21, 1.2, 'SEDEX', 'sedex', 'Q', '1') " +
                        "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, NRO_ORCAMENTO, DTA_ORCAMENTO) VALUES (@ORC, @DIA, '0001', 'A', @ORC, @DIA) " +
                        "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE) VALUES (@ORC, @DIA, '0001', 'A', 'I', @ORC)",
                        "@ORC", sOrc, "@DIA", DateTime.Today, "@CANAL", Publicas.EnumDescription(Publicas.enumeCommerce.VTEX));
                Publicas.drEmpresa = Ler("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'", "").Rows[0];
                ProPublicas.sCodLoja = "0001";
                bool bFim = false;
                try
                {
                    Passos.Executar(() =>
                        {
                            // FormAdm reads the platform's settings, then runs its function.
                            oeCommerce.DadosConfiguracao(Publicas.enumeCommerce.VTEX, "R");
                            oeCommerce.FuncaoAdministrativa(Publicas.enumeCommerce.VTEX);
                            while (!bFim)
                            {
                                Application.DoEvents();
                                Thread.Sleep(20);
                            }
                        },
                        Passos.Em<FormGerarEtiquetas>(f =>
                        {
                            ListView oLista = Passos.Controle<ListView>(f, "listViewPedidos");
                            if (oLista.Items.Count == 0 || !P074.Roteiro.Mostrada(f))
                                return false;
                            f.FormClosed += (s, e) => bFim = true;
                            oLista.Items[0].Checked = true;
                            f.BeginInvoke(new Action(Passos.Controle<Button>(f, "buttonEtiqueta").PerformClick));
                            return true;
                        }),
                        Passos.Em<FormGerarEtiquetas>(f =>
                        {
                            ListView oLista = Passos.Controle<ListView>(f, "listViewPedidos");
                            if (oLista.Items[0].SubItems[oLista.Columns["nro_track"].Index].Text == "")
                                return false;
                            f.BeginInvoke(new Action(Passos.Controle<Button>(f, "buttonFecharPLP").PerformClick));
                            return true;
                        }),
                        // Declined, the list is left as it was, with no other message; asked again, it is closed.
                        Passos.Responde("Fechar PLP dos Pedidos Selecionados ?", "No"),
                        Passos.Em<FormGerarEtiquetas>(f =>
                        {
                            f.BeginInvoke(new Action(Passos.Controle<Button>(f, "buttonFecharPLP").PerformClick));
                            return true;
                        }),
                        Passos.Responde("Fechar PLP dos Pedidos Selecionados ?", "Yes"),
                        Passos.Em<FormGerarEtiquetas>(f =>
                        {
                            ListView oLista = Passos.Controle<ListView>(f, "listViewPedidos");
                            if (oLista.Items[0].SubItems[oLista.Columns["ide_plp"].Index].Text == "")
                                return false;
                            Passos.Tecla(f, Keys.F9);
                            return true;
                        }));
                }
                finally
                {
                    Publicas.drEmpresa = null;
                    ProPublicas.sCodLoja = "";
                }
                // What the stand-in received: one label of the service, and the list of that label with the order's receiver.
                Assert.StartsWith("DL76023727 BR\t124884\t", Assert.Single(oSigep.Etiquetas));
                string sPlp = File.ReadAllText(Path.Combine(oSigep.Pasta, "plps", "1000001.xml"), Encoding.GetEncoding("ISO-8859-1"));
                Assert.Contains("<numero_etiqueta>DL760237272BR</numero_etiqueta>", sPlp);
                Assert.Contains("<codigo_servico_postagem>04162</codigo_servico_postagem>", sPlp);
                // The item's 1.2 kg goes in grams, as the printed label shows it.
                Assert.Contains("<peso>1200</peso>", sPlp);
                Assert.Contains("MARIA DA SILVA", sPlp);
                // What the program wrote back: the label with its check digit on the order's item, the list's id on the order.
                Assert.Equal("DL760237272BR", Ler("SELECT NRO_TRACK FROM TB_ECOMD WHERE NRO_ORCAMENTO = @PEDIDO", sOrc).Rows[0][0].ToString().Trim());
                Assert.Equal("1000001", Ler("SELECT IDE_PLP FROM TB_ECOMC WHERE NRO_ORCAMENTO = @PEDIDO", sOrc).Rows[0][0].ToString().Trim());
            }
        }
    }
}
