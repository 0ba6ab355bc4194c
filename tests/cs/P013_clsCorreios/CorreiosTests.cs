using System;
using System.Configuration;
using System.IO;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.Serialization;
using clsCorreios;
using clsCorreios.Classes;
using clsCorreios.Classes.XML;
using clsCorreios.wsCorreios;
using Xunit;

namespace Tests.P013
{
    public class CorreiosTests
    {
        const string Ns = "http://cliente.bean.master.sigep.bsb.correios.com.br/";

        static string Reply(string operation, string inner) =>
            "<ns2:" + operation + "Response xmlns:ns2=\"" + Ns + "\">" + inner + "</ns2:" + operation + "Response>";

        static DadosCorreios Dados(string url) =>
            new DadosCorreios("0067599079", "34028316000103", "08082650", "9912208555", 124884, "10", "senha1", url, "usuario1");

        static XmlNode Call(SoapHost host, string operation)
        {
            var req = new XmlDocument();
            req.LoadXml(host.LastRequest);
            return req.GetElementsByTagName(operation, Ns)[0];
        }

        static clsCorreios.clsCorreios Correios() =>
            new clsCorreios.clsCorreios(null) { Integracao = clsPublicas.enumIntegracoes.viaSIGEP };

        // Job: ask the service for labels, then give the first one its check digit.
        [Fact]
        public async Task GetEtiquetas_SendsSenderAndService_ThenLabelGetsCheckDigit()
        {
            using (var host = new SoapHost())
            {
                host.Reply = Reply("solicitaEtiquetas", "<return>DL76023727 BR,DL76023730 BR</return>");
                var correios = Correios();
                string etiqueta = await correios.GetEtiquetas(Dados(host.Url), 3);

                Assert.Equal("DL76023727 BR", etiqueta);
                var call = Call(host, "solicitaEtiquetas");
                Assert.Equal("C", call["tipoDestinatario"].InnerText);
                Assert.Equal("34028316000103", call["identificador"].InnerText);
                Assert.Equal("124884", call["idServico"].InnerText);
                Assert.Equal("3", call["qtdEtiquetas"].InnerText);
                Assert.Equal("usuario1", call["usuario"].InnerText);

                Assert.Equal("DL760237272BR", correios.geraEtiquetaComDigitoVerificador(etiqueta.Trim()));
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

            using (var host = new SoapHost())
            {
                host.Reply = Reply("fechaPlpVariosServicos", "<return>4561237</return>");
                long id = await Correios().FecharPLP(Dados(host.Url), 2412151030, new[] { "DL76023727BR", "DL76023730BR" }, xml);

                Assert.Equal(4561237, id);
                var call = Call(host, "fechaPlpVariosServicos");
                Assert.Equal(xml, call["xml"].InnerText);
                Assert.Equal("2412151030", call["idPlpCliente"].InnerText);
                Assert.Equal(2, call.SelectNodes("listaEtiquetas").Count);

                // A list id of 0 is no confirmation.
                host.Reply = Reply("fechaPlpVariosServicos", "<return>0</return>");
                Assert.Equal(-1, await Correios().FecharPLP(Dados(host.Url), 1, new[] { "DL76023727BR" }, xml));
            }
        }

        // Job: the configuration screen checks the posting card, then reads its services.
        [Fact]
        public async Task PostingCard_StatusAndServices()
        {
            using (var host = new SoapHost())
            {
                host.Reply = Reply("getStatusCartaoPostagem", "<return>Ativo</return>");
                Assert.Equal(statusCartao.Ativo, await Correios().GetStatusCartao(Dados(host.Url)));
                Assert.Equal("0067599079", Call(host, "getStatusCartaoPostagem")["numeroCartaoPostagem"].InnerText);

                host.Reply = Reply("buscaCliente",
                    "<return><contratos><cartoesPostagem><servicos><codigo>03220 </codigo><descricao>SEDEX CONTRATO AG</descricao><id>162022</id></servicos>"
                    + "<servicos><codigo>03298</codigo><descricao>PAC CONTRATO AG</descricao><id>162026</id></servicos></cartoesPostagem>"
                    + "<codigoDiretoria>10</codigoDiretoria></contratos></return>");
                clienteERP cliente = await Correios().GetServicosCartao(Dados(host.Url));

                Assert.Equal("10", cliente.contratos[0].codigoDiretoria);
                var servicos = cliente.contratos[0].cartoesPostagem[0].servicos;
                Assert.Equal(2, servicos.Length);
                Assert.Equal("03220 ", servicos[0].codigo);
                Assert.Equal(162026, servicos[1].id);
                Assert.Equal("9912208555", Call(host, "buscaCliente")["idContrato"].InnerText);
            }
        }

        // Job: CEP lookup at the address from the settings; the address fields follow the
        // upper-case, 25-character, no-accent rule, UF stays as sent.
        [Fact]
        public async Task ConsultarCEP_UsesSettingAddress_AndNormalisesFields()
        {
            using (var host = new SoapHost())
            {
                var settings = (ApplicationSettingsBase)typeof(AtendeClienteService).Assembly
                    .GetType("clsCorreios.Properties.Settings").GetProperty("Default").GetValue(null);
                settings["clsCorreios_wsCorreios_AtendeClienteService"] = host.Url;
                host.Reply = Reply("consultaCEP",
                    "<return><bairro>Bela Vista</bairro><cep>01310100</cep><cidade>São Paulo</cidade><complemento2>- até 610 - lado par</complemento2>"
                    + "<end>Avenida Paulista da Conceição Antônia</end><uf>sp</uf></return>");

                var cep = await Correios().ConsultarCEP("01.310-100");

                Assert.Equal("01310100", Call(host, "consultaCEP")["cep"].InnerText);
                Assert.Equal(1, cep.Codigo);
                Assert.Equal("AVENIDA PAULISTA DA CONCE", cep.Logradouro);
                Assert.Equal("SAO PAULO", cep.Localidade);
                Assert.Equal("- ATE 610 - LADO PAR", cep.Complemento);
                Assert.Equal("BELA VISTA", cep.Bairro);
                Assert.Equal("sp", cep.UF);
            }
        }

        // A service fault reaches the caller as one message naming both layers.
        [Fact]
        public async Task ServiceFault_IsRethrownWithOperationNames()
        {
            using (var host = new SoapHost())
            {
                host.Status = 500;
                host.Reply = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>Cartao de postagem invalido</faultstring></soap:Fault>";
                var ex = await Assert.ThrowsAsync<Exception>(() => Correios().GetEtiquetas(Dados(host.Url), 1));
                Assert.StartsWith("Correios.GetEtiquetas: \nSIGEP.GetEtiquetas.WS: \n", ex.Message);
                Assert.Contains("Cartao de postagem invalido", ex.Message);
            }
        }
    }
}
