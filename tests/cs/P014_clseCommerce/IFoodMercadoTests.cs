/*
 * Tests for iFood Mercado run through the worker against the shop fixture's iFood routes. Pedido
 * writes a waiting order (status PE0) for store 1. Configurar sets the client secret to either
 * Token or a wrong one. The product test treats the batch file written under sPedidos as what the
 * shop received, and checks its fields after the worker runs. The order test waits for a later
 * round to make sure the same order is inserted only once.
 */
using System;
using System.Globalization;
using System.IO;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// iFood Mercado through the facade's worker: with its token, the store's waiting orders (events
    /// PE0) downloaded into the sale tables once, and the store's promotion products for this platform
    /// sent as a product batch, against the shop stand-in's iFood Mercado routes.
    /// </summary>
    public class IFoodMercadoTests : Canal
    {
        public IFoodMercadoTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.iFoodMercado)
        {
            // Both order files and the received batch live in this folder, so it must exist first.
            Directory.CreateDirectory(Path.Combine(sPedidos, "ifood"));
        }

        /// <summary>
        /// The product test takes the existence of this file as the sign that the batch arrived,
        /// and reads its contents from it.
        /// </summary>
        string Recebido => Path.Combine(sPedidos, "ifood", "produtos.json");

        void Configurar(string sSegredo, bool bVenda, bool bProdutos)
        {
            Configurar("/ifood/", oAtivo =>
            {
                oAtivo.ClientId = "cliente";
                oAtivo.Chave = sSegredo;
                // Usuario "1" is the same value as idLoja in the orders and in the batch
                // assertion.
                oAtivo.Usuario = "1";
                oAtivo.Token = "";
                oAtivo.TokenValidade = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.Venda = bVenda;
                oAtivo.Preco = bProdutos;
                oAtivo.Estoque = bProdutos;
            });
        }

        void Pedido(int iId)
        {
            // The order file name and codigo are both "i" followed by the id, so i801 is the key
            // looked up in the sale tables. The item totals are 2 × 10.5 = 21 plus 5, giving 26,
            // which equals valorTotal. InvariantCulture keeps the ':' in the date pattern fixed.
            File.WriteAllText(Path.Combine(sPedidos, "ifood", "i" + iId + ".json"), string.Format(CultureInfo.InvariantCulture,
                "{{\"id\":{0},\"codigo\":\"i{0}\",\"codigoLoja\":\"{0}\",\"status\":\"PE0\",\"idLoja\":1,\"dataHora\":\"{1:yyyy-MM-ddTHH:mm:ss}\",\"entrega\":true," +
                "\"valorTotal\":26,\"valorDesconto\":0,\"valorCorrigido\":26,\"valorEntrega\":0,\"valorConveniencia\":0," +
                "\"cliente\":{{\"nome\":\"Maria da Silva\",\"cpf\":\"12345678909\",\"telefoneCelular\":\"11988887777\"}}," +
                "\"enderecoEntrega\":{{\"logradouro\":\"Rua A\",\"numero\":\"10\",\"bairro\":\"Centro\",\"cidade\":\"Sao Paulo\",\"uf\":\"SP\",\"cep\":\"01001000\"}}," +
                "\"items\":[{{\"id\":\"1\",\"index\":1,\"codigoBarra\":\"7891000100103\",\"produto\":\"Produto A\",\"quantidade\":2,\"quantidade3\":2,\"valor\":10.5,\"valorOriginal\":10.5,\"valorTotal\":21,\"indisponivel\":false}}," +
                "{{\"id\":\"2\",\"index\":2,\"codigoBarra\":\"7891000100202\",\"produto\":\"Produto B\",\"quantidade\":1,\"quantidade3\":1,\"valor\":5,\"valorOriginal\":5,\"valorTotal\":5,\"indisponivel\":false}}]}}",
                iId, DateTime.Now));
        }

        [Fact]
        public void PedidoEsperandoEntraNoBancoUmaVez()
        {
            Configurar(Token, true, false);
            Pedido(801);

            Executar("D", () => Ler(SqlVenda, "i801").Rows.Count > 0);
            // "Pedido i801" must be logged more than once, so a later round sees the order again
            // before the single-insert check.
            Executar("D", () => { lock (lMensagens) return lMensagens.FindAll(m => m.Contains("Pedido i801")).Count > 1; });

            ConferirVendaOms("i801", "801");
        }

        [Fact]
        public void ProdutosEnviadosComPrecoEEstoque()
        {
            Configurar(Token, false, true);
            Promocao("7891000800101", 7, 15m, 12.90m);

            // The wait ends when the batch file appears, and the assertion after it reports the
            // log if it never did.
            Executar("U", () => File.Exists(Recebido));

            Assert.True(File.Exists(Recebido), string.Join("\n", lMensagens));
            string sLote = File.ReadAllText(Recebido);
            Assert.Contains("\"idLoja\":1", sLote);
            Assert.Contains("\"codigoBarra\":\"7891000800101\"", sLote);
            // The list price of 15 and the promotion price of 12.9 must appear next to each other,
            // in this order.
            Assert.Contains("\"valor\":15,\"valorPromocao\":12.9", sLote);
            Assert.Contains("\"quantidadeEstoqueAtual\":7", sLote);
        }

        [Fact]
        public void SegredoRecusadoNadaEBaixado()
        {
            Configurar("outro", true, false);
            Pedido(802);

            Executar("D", () => Mensagem("Erro ao Buscar o TOKEN"));

            Assert.True(Mensagem("Erro ao Buscar o TOKEN"), string.Join("\n", lMensagens));
            Assert.Equal(0, Ler(SqlVenda, "i802").Rows.Count);
        }
    }
}
