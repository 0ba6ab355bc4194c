using System.Net;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// Magento (REST) through the facade's worker: with the admin token, the store's promotion products
    /// for this platform sent as price and stock changes by SKU, against the shop stand-in's Magento routes.
    /// </summary>
    public class MagentoApiTests : Canal
    {
        public MagentoApiTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.MagentoAPI)
        {
        }

        void Configurar(string sSenha)
        {
            Configurar("/magento/", oAtivo =>
            {
                oAtivo.Usuario = "admin";
                oAtivo.Senha = sSenha;
                oAtivo.Token = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.ContatoPadrao = "1";
                oAtivo.Venda = false;
                oAtivo.Preco = true;
                oAtivo.Estoque = true;
            });
            Promocao("7891000900101", 7, 15m, 12.90m);
        }

        /// <summary>The product as the stand-in holds it, read with a token of its own; null when it has none.</summary>
        string Produto(string sSku)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("Content-Type", "application/json");
                string sToken = oWeb.UploadString("http://127.0.0.1:" + iPorta + "/magento/rest/V1/integration/admin/token", "{\"username\":\"admin\",\"password\":\"" + Token + "\"}").Trim('"');
                oWeb.Headers.Add("Authorization", "Bearer " + sToken);
                try
                {
                    return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/magento/rest/V1/products/" + sSku);
                }
                catch (WebException ex) when ((ex.Response as HttpWebResponse)?.StatusCode == HttpStatusCode.NotFound)
                {
                    return null;
                }
            }
        }

        [Fact]
        public void PrecoEEstoqueEnviadosPeloSku()
        {
            Configurar(Token);

            Executar("U", () => Produto("7891000900101") != null);

            string sProduto = Produto("7891000900101");
            Assert.True(sProduto != null, string.Join("\n", lMensagens));
            Assert.Contains("\"price\":12.9", sProduto);
            Assert.Contains("\"stock_item\":{\"qty\":7}", sProduto);
        }

        [Fact]
        public void SenhaRecusadaNadaEEnviado()
        {
            Configurar("outra");

            Executar("U", () => Mensagem("sign-in was incorrect"));

            Assert.True(Mensagem("sign-in was incorrect"), string.Join("\n", lMensagens));
            Assert.Null(Produto("7891000900101"));
        }
    }
}
