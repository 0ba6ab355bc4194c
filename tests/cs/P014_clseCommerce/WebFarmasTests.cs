using System.IO;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// WEBFARMAS through the facade's worker: with the token its login gives, the store's e-commerce
    /// promotion products are sent as a product file (code|name|stock|price|promotion price) to the
    /// shop stand-in, which keeps it as webfarmas/produtos.txt in its data folder.
    /// </summary>
    public class WebFarmasTests : Canal
    {
        public WebFarmasTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.WEBFarmas)
        {
        }

        string Recebido => Path.Combine(sPedidos, "webfarmas", "produtos.txt");

        void Configurar(string sSenha)
        {
            Configurar("/webfarmas/", oAtivo =>
            {
                oAtivo.Usuario = "loja@exemplo.com";
                oAtivo.Senha = sSenha;
                oAtivo.Cadastrar = true;
            });
        }

        [Fact]
        public void ProdutosEnviadosComOToken()
        {
            Configurar(Token);
            Promocao("7891000500101", 7, 15m, 12.90m, "7891000500202", 0, 5m, 5m);

            Executar("U", () => File.Exists(Recebido));

            Assert.True(File.Exists(Recebido), string.Join("\n", lMensagens));
            Assert.Equal(new[] { "7891000500101|PRODUTO 7891000500101|7|15.00|12.90", "7891000500202|PRODUTO 7891000500202||5.00|5.00" },
                File.ReadAllLines(Recebido));
        }

        [Fact]
        public void SenhaRecusadaNadaEEnviado()
        {
            Configurar("outra");
            Promocao("7891000500101", 7, 15m, 12.90m);

            Executar("U", () => File.Exists(Recebido) || File.Exists("webfarmas-produtos.txt"), 10);

            Assert.False(File.Exists("webfarmas-produtos.txt"));
            Assert.False(File.Exists(Recebido));
        }
    }
}
