using System;
using System.Configuration;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;
using Auxiliares;
using clsCorreios;
using clsCorreios.Classes;
using clsCorreios.Classes.XML;
using clsCorreios.wsCorreios;
using Xunit;

namespace Tests.P013
{
    public class CorreiosTests
    {
        static DadosCorreios Dados(string url, string senha = "sigep") =>
            new DadosCorreios("0067599079", "34028316000103", "08082650", "9912208555", 124884, "10", senha, url, "sigep");

        static clsCorreios.clsCorreios Correios() =>
            new clsCorreios.clsCorreios(null) { Integracao = clsPublicas.enumIntegracoes.viaSIGEP };

        // Job: ask the service for labels (the next of the service's range each time), then give the first one its
        // check digit, which the service computes the same.
        [Fact]
        public async Task GetEtiquetas_NextOfTheRange_ThenLabelGetsCheckDigit()
        {
            using (var sigep = new Sigep())
            {
                var correios = Correios();
                string etiqueta = await correios.GetEtiquetas(Dados(sigep.Url), 3);
                Assert.Equal("DL76023727 BR", etiqueta);
                Assert.Equal("DL76023730 BR", await correios.GetEtiquetas(Dados(sigep.Url), 1));
                Assert.Equal(4, sigep.Etiquetas.Length);
                Assert.StartsWith("DL76023729 BR\t124884\t", sigep.Etiquetas[2]);

                Assert.Equal("DL760237272BR", correios.geraEtiquetaComDigitoVerificador(etiqueta.Trim()));
                Assert.Equal(new[] { 2 }, await correios.GerarDigitoVerificador(etiqueta, Dados(sigep.Url)));
            }
        }

        // The check digit: remainder 0 gives 5, remainder 1 gives 0; a label without the blank
        // gets it too; one too short to hold a number fails.
        [Fact]
        public void CheckDigit_EdgeRemaindersAndReplacedDigit()
        {
            var correios = Correios();
            Assert.Equal("SQ000000005BR", correios.geraEtiquetaComDigitoVerificador("SQ00000000 BR"));
            Assert.Equal("SQ000040000BR", correios.geraEtiquetaComDigitoVerificador("SQ00004000 BR"));
            Assert.Equal("DL760237272BR", correios.geraEtiquetaComDigitoVerificador("DL76023727BR"));
            Assert.Throws<ArgumentOutOfRangeException>(() => correios.geraEtiquetaComDigitoVerificador("DL7602BR"));
        }

        // Job: close a pre-posting list with the XML the e-commerce screen builds.
        [Fact]
        public async Task FecharPLP_SendsXmlAndLabels_ReturnsListIdOrMinusOne()
        {
            var log = new correioslog
            {
                tipo_arquivo = tipo_arquivo.Postagem,
                versao_arquivo = 2.3M,
                plp = new plp { cartao_postagem = "0067599079" },
                remetente = new remetente { nome_remetente = new XmlDocument().CreateCDataSection("Farmácia & Cia"), uf_remetente = uf_remetente.SP },
                forma_pagamento = "",
                objeto_postal = new[] { new objeto_postal { numero_etiqueta = "DL760237272BR", nacional = new nacional { uf_destinatario = uf_destinatario.RJ } } }
            };
            var writer = new StringWriter();
            new XmlSerializer(typeof(correioslog)).Serialize(writer, log);
            string xml = writer.ToString();
            Assert.Contains("<nome_remetente><![CDATA[Farmácia & Cia]]></nome_remetente>", xml);
            Assert.Contains("<uf_destinatario>RJ</uf_destinatario>", xml);

            using (var sigep = new Sigep())
            {
                var correios = Correios();
                await correios.GetEtiquetas(Dados(sigep.Url), 1);
                long id = await correios.FecharPLP(Dados(sigep.Url), 2412151030, new[] { "DL76023727BR" }, xml);

                Assert.Equal(1000001, id);
                Assert.Equal(xml, File.ReadAllText(Path.Combine(sigep.Pasta, "plps", "1000001.xml"), System.Text.Encoding.GetEncoding("ISO-8859-1")));
                var plp = new XmlDocument();
                plp.LoadXml(await correios.GetXMLPLP(Dados(sigep.Url), id));
                Assert.Equal("1000001", plp.SelectSingleNode("/correioslog/plp/id_plp").InnerText);
                Assert.Equal("DL760237272BR", plp.SelectSingleNode("/correioslog/objeto_postal/numero_etiqueta").InnerText);

                // A label already in a list closes no other.
                var ex = await Assert.ThrowsAsync<Exception>(() => correios.FecharPLP(Dados(sigep.Url), 1, new[] { "DL76023727BR" }, xml));
                Assert.Contains("DL76023727BR já está em outra PLP", ex.Message);
            }
        }

        // Job: the configuration screen checks the posting card, then reads its services.
        [Fact]
        public async Task PostingCard_StatusAndServices()
        {
            using (var sigep = new Sigep())
            {
                Assert.Equal(statusCartao.Ativo, await Correios().GetStatusCartao(Dados(sigep.Url)));
                clienteERP cliente = await Correios().GetServicosCartao(Dados(sigep.Url));

                Assert.Equal("10", cliente.contratos[0].codigoDiretoria);
                var servicos = cliente.contratos[0].cartoesPostagem[0].servicos;
                Assert.Equal(2, servicos.Length);
                Assert.Equal("04162", servicos[0].codigo);
                Assert.Equal(124849, servicos[1].id);
            }
        }

        // Job: the customer register's CEP look-up (005 VerificaCep_XML) at the address from the settings, run on a
        // screen's thread, whose queue runs nothing while the look-up waits; the address fields follow the
        // upper-case, 25-character, no-accent rule, UF stays as sent; a CEP the service lacks comes back as the error.
        [Fact]
        public void ConsultarCEP_UsesSettingAddress_AndNormalisesFields()
        {
            using (var sigep = new Sigep())
            {
                var settings = (ApplicationSettingsBase)typeof(AtendeClienteService).Assembly
                    .GetType("clsCorreios.Properties.Settings").GetProperty("Default").GetValue(null);
                settings["clsCorreios_wsCorreios_AtendeClienteService"] = sigep.Url;
                File.WriteAllText(Path.Combine(sigep.Pasta, "ceps.txt"), "01310100;Avenida Paulista da Conceição Antônia;- até 610 - lado par;Bela Vista;São Paulo;sp\n");
                Auxiliar.CEP cep = default(Auxiliar.CEP), falta = default(Auxiliar.CEP);
                var tela = new Thread(() =>
                {
                    SynchronizationContext.SetSynchronizationContext(new FilaDaTela());
                    cep = Publicas.objAUX.VerificaCep_XML(null, "01.310-100");
                    falta = Publicas.objAUX.VerificaCep_XML(null, "99999-999");
                });
                tela.Start();

                Assert.True(tela.Join(60000), "the look-up waits for the screen's thread");
                Assert.Equal("", cep.sErro);
                Assert.Equal("01310100", cep.sCep);
                Assert.Equal("AVENIDA PAULISTA DA CONCE", cep.sRua);
                Assert.Equal("SAO PAULO", cep.sCidade);
                Assert.Equal("BELA VISTA", cep.sBairro);
                Assert.Equal("sp", cep.sUf);
                Assert.Contains("CEP NAO ENCONTRADO", falta.sErro);
            }
        }

        /// <summary>A screen thread's queue: what is posted to it runs only when the thread is free again.</summary>
        sealed class FilaDaTela : SynchronizationContext
        {
            public override void Post(SendOrPostCallback d, object state)
            {
            }
        }

        // A wrong password is refused: the fault reaches the caller as one message naming both layers.
        [Fact]
        public async Task WrongPassword_IsRefused_WithOperationNames()
        {
            using (var sigep = new Sigep())
            {
                var ex = await Assert.ThrowsAsync<Exception>(() => Correios().GetEtiquetas(Dados(sigep.Url, "errada"), 1));
                Assert.StartsWith("Correios.GetEtiquetas: \nSIGEP.GetEtiquetas.WS: \n", ex.Message);
                Assert.Contains("Usuário ou senha inválidos", ex.Message);
                Assert.Empty(sigep.Etiquetas);
            }
        }
    }
}
