using System.IO;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// RAPPI through the facade's worker: the store's e-commerce promotion products sent as a dataset
    /// batch (price, promotion price, stock) to the shop stand-in, and the control file of what the
    /// shop accepted, from which a refused batch is left out so that the next round sends it again.
    /// </summary>
    public class RappiTests : Canal
    {
        public RappiTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.RAPPI)
        {
        }

        string Recebido => Path.Combine(sPedidos, "rappi", "dataset.json");
        const string Controle = "TXT/RAPPI_PromoProdutos.txt";

        void Configurar(string sChave)
        {
            Configurar("/rappi/datasets", oAtivo =>
            {
                oAtivo.Token = sChave;
                oAtivo.TokenValidade = "";
            });
            Promocao("7891000600108", 7, 15m, 12.90m);
        }

        [Fact]
        public void ProdutosEnviadosEGuardadosNoControle()
        {
            Configurar(Token);

            Executar("U", () => Mensagem("RAPPI-Salvando Produtos Enviados"));

            Assert.True(File.Exists(Recebido), string.Join("\n", lMensagens));
            string sLote = File.ReadAllText(Recebido);
            Assert.Contains("\"store_id\":\"0001\",\"id\":\"7891000600108\",\"ean\":\"7891000600108\"", sLote);
            Assert.Contains("\"price\":15,\"discount_price\":12.9", sLote);
            Assert.Contains("\"stock\":7,\"is_available\":true", sLote);
            Assert.Contains("7891000600108", File.ReadAllText(Controle));
        }

        [Fact]
        public void ChaveRecusadaNaoEntraNoControle()
        {
            Configurar("outra");

            Executar("U", () => Mensagem("RAPPI-Salvando Produtos Enviados"));

            Assert.False(File.Exists(Recebido));
            Assert.False(File.Exists(Controle), string.Join("\n", lMensagens));
        }
    }
}
