/*
 * Tests for the E-Com Plus platform run through the worker against the shop fixture's E-Com Plus
 * routes. The constructor writes a two-product catalog, and Pedido writes one paid order file per
 * test. Configurar fills the active account with either the right key (Token) or a wrong one. The
 * EComPlus helper logs in as a separate admin to read back what the worker changed. Each test runs
 * the worker with a predicate and then checks the database and the shop's view of the order or
 * product.
 */
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// E-Com Plus through the facade's worker: with the access token its authentication gives, the paid
    /// orders downloaded into the sale tables (each item's list price from the catalog) and marked as
    /// downloaded, and the store's promotion products for this platform created in the catalog with
    /// their price and stock, against the shop stand-in's E-Com Plus routes.
    /// </summary>
    public class EComPlusTests : Canal
    {
        public EComPlusTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.EComPlus)
        {
            // The ecomplus folder under sPedidos must exist before the catalog and order files can
            // be written into it.
            Directory.CreateDirectory(Path.Combine(sPedidos, "ecomplus"));
            // Catalog entries p1 and p2 match the product_id and sku of the two items Pedido
            // writes, with list prices of 10.5 and 5.
            File.WriteAllText(Path.Combine(sPedidos, "ecomplus", "produtos.json"),
                "[{\"_id\":\"p1\",\"sku\":\"7891000100103\",\"name\":\"Produto A\",\"base_price\":10.5,\"price\":10.5,\"quantity\":5}," +
                "{\"_id\":\"p2\",\"sku\":\"7891000100202\",\"name\":\"Produto B\",\"base_price\":5,\"price\":5,\"quantity\":5}]");
        }

        void Configurar(string sChave, bool bVenda, bool bProdutos)
        {
            // Token and TokenValidade are emptied, so no stored token is carried into the run.
            // bProdutos switches Cadastrar, Preco and Estoque together, so product tests create,
            // price and stock in one go.
            Configurar("/ecomplus/", oAtivo =>
            {
                oAtivo.Usuario = "5f0000000000000000000001";
                oAtivo.LojaNumeroCRF = "1011";
                oAtivo.Chave = sChave;
                oAtivo.Token = "";
                oAtivo.TokenValidade = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.Venda = bVenda;
                oAtivo.Cadastrar = bProdutos;
                oAtivo.Preco = bProdutos;
                oAtivo.Estoque = bProdutos;
                oAtivo.Correio = false;
            });
        }

        /// <summary>A route of the stand-in read with a token of its own, as the store's admin would.</summary>
        string EComPlus(string sRota)
        {
            using (WebClient oWeb = new WebClient())
            {
                // X-Store-ID 1011 is the same value Configurar puts in LojaNumeroCRF.
                oWeb.Headers.Add("X-Store-ID", "1011");
                string sLogin = oWeb.UploadString("http://127.0.0.1:" + iPorta + "/ecomplus/_authenticate.json", "{\"_id\":\"admin\",\"api_key\":\"" + Token + "\"}");
                // If no access_token is found in the login reply, Groups[1].Value is an empty
                // string and the header is sent empty.
                oWeb.Headers.Add("X-Access-Token", Regex.Match(sLogin, "\"access_token\":\"([^\"]+)\"").Groups[1].Value);
                return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/ecomplus/" + sRota);
            }
        }

        void Pedido(string sId, int iNumero)
        {
            // InvariantCulture fixes the ':' separators in the date pattern, which a custom format
            // otherwise takes from the current culture. Doubled braces are literal JSON braces.
            // The totals agree with the items: 2 × 10.5 + 1 × 5 = 26.
            File.WriteAllText(Path.Combine(sPedidos, "ecomplus", sId + ".json"), string.Format(CultureInfo.InvariantCulture,
                "{{\"_id\":\"{0}\",\"number\":{1},\"financial_status\":{{\"current\":\"paid\"}}," +
                "\"amount\":{{\"subtotal\":26,\"discount\":0,\"freight\":0,\"tax\":0,\"total\":26}}," +
                "\"buyers\":[{{\"_id\":\"b1\",\"name\":{{\"given_name\":\"Maria\",\"family_name\":\"da Silva\"}},\"doc_number\":\"12345678909\",\"phones\":[{{\"number\":\"11988887777\"}}]}}]," +
                "\"items\":[{{\"_id\":\"i1\",\"product_id\":\"p1\",\"sku\":\"7891000100103\",\"name\":\"Produto A\",\"quantity\":2,\"price\":10.5,\"final_price\":10.5}}," +
                "{{\"_id\":\"i2\",\"product_id\":\"p2\",\"sku\":\"7891000100202\",\"name\":\"Produto B\",\"quantity\":1,\"price\":5,\"final_price\":5}}]," +
                "\"shipping_lines\":[{{\"_id\":\"s1\",\"to\":{{\"zip\":\"01001000\",\"province_code\":\"SP\",\"name\":\"Maria\",\"city\":\"Sao Paulo\",\"borough\":\"Centro\",\"street\":\"Rua A\",\"number\":10}},\"price\":0}}]," +
                "\"payments_history\":[{{\"status\":\"paid\",\"date_time\":\"{2:yyyy-MM-ddTHH:mm:ss}\",\"flags\":[\"checkout\"]}}]}}",
                sId, iNumero, DateTime.Now));
        }

        [Fact]
        public void PedidoPagoEntraNoBancoEFicaMarcado()
        {
            Configurar(Token, true, false);
            Pedido("e701", 701);

            // The predicate needs both the sale row and the "welsarel:complete" marker on the
            // order, so it does not pass between the insert and the marking.
            Executar("D", () => Ler(SqlVenda, "e701").Rows.Count > 0 && EComPlus("orders/e701.json").Contains("welsarel:complete"));

            ConferirVendaOms("e701", "701");
            Assert.Contains("welsarel:complete", EComPlus("orders/e701.json"));
            // This query lists paid orders that still lack the marker, so a marked order must not
            // appear in it.
            Assert.DoesNotContain("e701", EComPlus("orders.json?financial_status.current=paid&hidden_metafields.value!=welsarel:complete"));
        }

        [Fact]
        public void ProdutoDaPromocaoCriadoComPrecoEEstoque()
        {
            Configurar(Token, false, true);
            // Judging by the assertions below, the arguments give stock 7, list price 15 and
            // promotion price 12.90.
            Promocao("7891000700101", 7, 15m, 12.90m);

            // Waiting for the saving message, and not only for the SKU to appear, lets the worker
            // finish its save before the product is read.
            Executar("U", () => EComPlus("products.json").Contains("7891000700101") && Mensagem("EComPlus-Salvando Produtos Enviados"));

            // The pattern needs "_id" to come directly before "sku" in the listing. An empty match
            // means the product was not found, and the log is shown.
            string sId = Regex.Match(EComPlus("products.json"), "\"_id\":\"([^\"]+)\",\"sku\":\"7891000700101\"").Groups[1].Value;
            Assert.True(sId != "", string.Join("\n", lMensagens));
            string sProduto = EComPlus("products/" + sId + ".json");
            Assert.Contains("\"base_price\":15", sProduto);
            Assert.Contains("\"price\":12.9", sProduto);
            Assert.Contains("\"quantity\":7", sProduto);
            Assert.Contains("\"available\":false", sProduto);
        }

        [Fact]
        public void ChaveRecusadaNadaEBaixado()
        {
            // "outra" differs from Token, so the fixture refuses the authentication.
            Configurar("outra", true, false);
            Pedido("e702", 702);

            Executar("D", () => Mensagem("Erro ao Buscar o TOKEN"));

            Assert.True(Mensagem("Erro ao Buscar o TOKEN"), string.Join("\n", lMensagens));
            Assert.Equal(0, Ler(SqlVenda, "e702").Rows.Count);
            // An order that was never downloaded must also stay unmarked on the shop side.
            Assert.DoesNotContain("welsarel:complete", EComPlus("orders/e702.json"));
        }
    }
}
