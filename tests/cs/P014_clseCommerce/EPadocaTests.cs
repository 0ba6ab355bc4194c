/*
 * Tests for the ePadoca platform run through the worker against the shop fixture's ePadoca routes.
 * Pedido writes an open e-commerce order file, and Configurar sets the password to either Token or
 * a wrong value. One test checks that an accepted order reaches the sale tables only once, even
 * after later fetch rounds. The other checks that a refused password logs a token error and
 * inserts nothing.
 */
using System;
using System.IO;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// ePadoca through the facade's worker: with its token and the bakery the access gives, the open
    /// e-commerce orders downloaded into the sale tables, each once, against the shop stand-in's ePadoca
    /// routes. The platform's product upload is not implemented by the code ("Funcao nao Implementada").
    /// </summary>
    public class EPadocaTests : Canal
    {
        public EPadocaTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.ePadoca)
        {
            // Orders are read from this folder, so it must exist before Pedido writes into it.
            Directory.CreateDirectory(Path.Combine(sPedidos, "epadoca"));
        }

        void Configurar(string sSenha)
        {
            Configurar("/epadoca/", oAtivo =>
            {
                oAtivo.Usuario = "loja";
                // Senha is the value that is switched between accepted (Token) and refused
                // ("outra").
                oAtivo.Senha = sSenha;
                oAtivo.LojaNumeroCRF = "password";
                oAtivo.Chave = "";
                oAtivo.Token = "";
                oAtivo.TokenValidade = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.ContatoPadrao = "1";
                oAtivo.Venda = true;
            });
        }

        void Pedido(string sGuid, string sNumero)
        {
            // The registration date carries only day, month and time, in the "dd/MM às HH:mm"
            // shape. Money fields are strings with two decimals, and the subtotal agrees with the
            // items: 2 × 10.5 + 5 = 26.
            File.WriteAllText(Path.Combine(sPedidos, "epadoca", sGuid + ".json"),
                "{\"guid\":\"" + sGuid + "\",\"numero\":\"" + sNumero + "\",\"tipoPedido\":\"Ecommerce\",\"tipoEntrega\":0," +
                "\"dataCadastro\":\"" + DateTime.Now.ToString("dd/MM") + " às " + DateTime.Now.ToString("HH:mm") + "\"," +
                "\"usuarioConsumidorNome\":\"Maria da Silva\",\"cpf\":\"12345678909\",\"email\":\"maria@exemplo.com\",\"telefone\":\"11988887777\"," +
                "\"enderecoLogradouro\":\"Rua A\",\"enderecoNumero\":\"10\",\"enderecoBairro\":\"Centro\",\"enderecoCidade\":\"Sao Paulo\",\"enderecoSiglaEstado\":\"SP\",\"enderecoCep\":\"01001000\"," +
                "\"valorSubTotal\":\"26.00\",\"valorDesconto\":\"0.00\",\"valorFrete\":\"0.00\",\"valorTotal\":\"26.00\"," +
                "\"produtoL\":[{\"guid\":\"a1\",\"sku\":\"7891000100103\",\"nome\":\"Produto A\",\"quantidade\":2,\"valor\":10.5}," +
                "{\"guid\":\"b1\",\"sku\":\"7891000100202\",\"nome\":\"Produto B\",\"quantidade\":1,\"valor\":5}]}");
        }

        [Fact]
        public void PedidoAbertoEntraNoBancoUmaVez()
        {
            Configurar(Token);
            Pedido("g901", "901");

            // The first wait ends once the sale row exists.
            Executar("D", () => Ler(SqlVenda, "g901").Rows.Count > 0);
            // The second wait needs "Buscando Pedidos" logged more than once, so at least one
            // later round runs after the insert before ConferirVendaOms checks the sale. The list
            // is locked while it is scanned, because other code may be adding to it.
            Executar("D", () => { lock (lMensagens) return lMensagens.FindAll(m => m.Contains("Buscando Pedidos")).Count > 1; });

            ConferirVendaOms("g901", "901");
        }

        [Fact]
        public void SenhaRecusadaNadaEBaixado()
        {
            Configurar("outra");
            Pedido("g902", "902");

            // The run is considered over once the token error is logged, and no sale row may
            // exist.
            Executar("D", () => Mensagem("Erro ao Buscar o TOKEN"));

            Assert.True(Mensagem("Erro ao Buscar o TOKEN"), string.Join("\n", lMensagens));
            Assert.Equal(0, Ler(SqlVenda, "g902").Rows.Count);
        }
    }
}
