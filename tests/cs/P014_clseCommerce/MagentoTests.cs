using System;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// Magento (SOAP) through the facade's worker: with a session, the store's promotion products created in the
    /// shop's catalog, or their price and stock updated by SKU, against the shop stand-in's SOAP route over TLS
    /// (its own certificate, loja.pem, the one trusted while the test runs).
    /// </summary>
    public class MagentoTests : Canal, IDisposable
    {
        readonly System.Net.Security.RemoteCertificateValidationCallback oAnterior = ServicePointManager.ServerCertificateValidationCallback;

        public MagentoTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.Magento)
        {
            ServicePointManager.ServerCertificateValidationCallback = (s, oCertificado, c, e) => e == System.Net.Security.SslPolicyErrors.None ||
                new X509Certificate2(Path.Combine(sPedidos, "loja.pem")).Thumbprint == new X509Certificate2(oCertificado).Thumbprint;
        }

        void IDisposable.Dispose()
        {
            ServicePointManager.ServerCertificateValidationCallback = oAnterior;
            Dispose();
        }

        void Configurar(string sSenha, bool bCadastrar)
        {
            Configurar("/magento/api/v2_soap/", oAtivo =>
            {
                oAtivo.URL = "https://127.0.0.1:" + iPorta + "/magento/api/v2_soap/";
                oAtivo.Usuario = "admin";
                oAtivo.Senha = sSenha;
                oAtivo.Cadastrar = bCadastrar;
                oAtivo.Preco = true;
                oAtivo.Estoque = true;
            });
        }

        /// <summary>The product created with its price, promotion price and stock; then, with Cadastrar off, its stock and price updated by SKU.</summary>
        [Fact]
        public void ProdutoCriadoEDepoisAtualizadoPeloSku()
        {
            Configurar(Token, true);
            Promocao("7891000900101", 7, 15m, 12.90m);

            Executar("U", () => MagentoApiTests.Produto(iPorta, "7891000900101") != null);

            string sProduto = MagentoApiTests.Produto(iPorta, "7891000900101");
            Assert.True(sProduto != null, string.Join("\n", lMensagens));
            Assert.Contains("\"name\":\"PRODUTO 7891000900101\"", sProduto);
            Assert.Contains("\"price\":\"15\",\"special_price\":\"12.9\"", sProduto);
            Assert.Contains("\"stock_data\":{\"qty\":\"7\",\"is_in_stock\":\"1\"}", sProduto);

            Configurar(Token, false);
            Promocao("7891000900101", 4, 16m, 13.50m);

            Executar("U", () => MagentoApiTests.Produto(iPorta, "7891000900101").Contains("\"qty\":\"4\""));

            sProduto = MagentoApiTests.Produto(iPorta, "7891000900101");
            Assert.True(sProduto.Contains("\"price\":\"16\",\"special_price\":\"13.5\""), sProduto + "\n" + string.Join("\n", lMensagens));
            Assert.Contains("\"stock_data\":{\"qty\":\"4\",\"is_in_stock\":\"1\"}", sProduto);
            Assert.Contains("\"name\":\"PRODUTO 7891000900101\"", sProduto);
        }

        [Fact]
        public void SenhaRecusadaNadaEnviado()
        {
            Configurar("outra", true);
            Promocao("7891000900101", 7, 15m, 12.90m);

            Executar("U", () => Mensagem("Verifique Usu"));

            Assert.True(Mensagem("Verifique Usu"), string.Join("\n", lMensagens));
            Assert.Null(MagentoApiTests.Produto(iPorta, "7891000900101"));
        }
    }
}
