/*
 * Runs VTEX's download ("D") and upload ("U") against the shop's VTEX routes. Each test writes its
 * settings with Configurar, prepares an order with PedidoOms or a promotion product with Promocao
 * plus a catalog file mapping its EAN to a SKU, then runs the worker until a condition read
 * through Vtex holds. The catalog file, catalogo.json in the vtex data folder, decides which SKU a
 * product's stock or price goes to. A product missing from it is written to a text list instead.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// VTEX through the facade's worker: its ready-for-handling orders downloaded into the sale tables
    /// and started, and the stock of the store's e-commerce promotion products sent to the SKUs the
    /// shop's catalog gives, against the shop stand-in's VTEX routes.
    /// </summary>
    public class VtexTests : Canal
    {
        /// <summary>
        /// Creates the vtex data folder, so the tests can write catalogo.json into it.
        /// </summary>
        public VtexTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.VTEX)
        {
            // CreateDirectory does nothing if the folder already exists.
            Directory.CreateDirectory(Path.Combine(sPedidos, "vtex"));
        }

        /// <summary>
        /// bVenda, bEstoque and bPreco turn on the order download, the stock upload and the price
        /// upload, one flag per test.
        /// </summary>
        void Configurar(bool bVenda, bool bEstoque, bool bPreco = false)
        {
            Configurar("/vtex/api/", oAtivo =>
            {
                oAtivo.Usuario = "loja";
                oAtivo.Chave = "chave";
                oAtivo.Token = Token;
                oAtivo.VendedorPadrao = "22";
                oAtivo.BrandId_Marca = "1";
                oAtivo.Venda = bVenda;
                oAtivo.Estoque = bEstoque;
                oAtivo.Preco = bPreco;
                // {nomedaconta} stays in the URL as written. PrecoDaPromocaoEnviadoAoHostDePrecos
                // expects it to be filled with "loja", the Usuario.
                oAtivo.URLPreco = "http://127.0.0.1:" + iPorta + "/vtex/{nomedaconta}/pricing/prices/";
                oAtivo.Cadastrar = false;
                oAtivo.Correio = false;
            });
        }

        /// <summary>
        /// GET on a route under /vtex/api/, sent with the token as the app-token header.
        /// </summary>
        string Vtex(string sRota)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("x-vtex-api-appToken", Token);
                return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/vtex/api/" + sRota);
            }
        }

        [Fact]
        public void PedidoProntoParaManuseioEntraNoBancoEComecaOManuseio()
        {
            Configurar(true, false);
            PedidoOms("vtex", "v501-01", "501");

            // Waits both for the sale row and for the order's status to have moved to handling.
            Executar("D", () => Ler(SqlVenda, "v501-01").Rows.Count > 0 && Vtex("oms/pvt/orders/v501-01").Contains("\"handling\""));

            ConferirVendaOms("v501-01", "501");
            Assert.Contains("\"handling\"", Vtex("oms/pvt/orders/v501-01"));
            // With the order started, the ready-for-handling list is empty.
            Assert.Equal("{\"list\":[],\"paging\":{\"total\":0,\"pages\":0,\"currentPage\":1}}", Vtex("oms/pvt/orders?f_status=ready-for-handling&page=1"));
        }

        [Fact]
        public void EstoqueDaPromocaoEnviadoAoSkuDoCatalogo()
        {
            Configurar(false, true);
            Promocao("7891000300101", 7, 12.90m, 12.90m);
            // RefId is the product's EAN and SkuId 500 is where its stock must go. The stock
            // asserted is 7, the Promocao stock, in warehouse "1".
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "catalogo.json"), "[{\"RefId\":\"7891000300101\",\"Id\":50,\"SkuId\":500}]");

            Executar("U", () => Vtex("logistics/pvt/inventory/skus/500").Contains("totalQuantity"));

            Assert.True(Vtex("logistics/pvt/inventory/skus/500").Contains("\"warehouseId\":\"1\",\"totalQuantity\":7"), string.Join("\n", lMensagens));
        }

        // The price goes to the price API's host (the setting URL Preco), with the account in its path.
        [Fact]
        public void PrecoDaPromocaoEnviadoAoHostDePrecos()
        {
            Configurar(false, false, true);
            Promocao("7891000300303", 4, 12.90m, 9.90m);
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "catalogo.json"), "[{\"RefId\":\"7891000300303\",\"Id\":60,\"SkuId\":600}]");
            string sPreco = "";

            // "../loja/pricing/prices/600" resolves to /vtex/loja/pricing/prices/600, the price
            // URL with "loja" as the account and 600 as the SKU. A WebException while no price
            // exists is ignored, and the poll goes on.
            Executar("U", () => { try { sPreco = Vtex("../loja/pricing/prices/600"); } catch (WebException) { } return sPreco != ""; });

            // listPrice 12.9 comes from the price, and costPrice 9.9 comes from the promotion
            // price given to Promocao.
            Assert.True(sPreco.Contains("\"listPrice\":12.9,") && sPreco.Contains("\"costPrice\":9.9"), sPreco + string.Join("\n", lMensagens));
        }

        [Fact]
        public void ProdutoForaDoCatalogoFicaNaListaSemSku()
        {
            Configurar(false, true);
            Promocao("7891000300202", 3, 5m, 5m);
            // An empty catalog gives no SKU for the product, so it is written to the list as EAN,
            // a tab, then its name.
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "catalogo.json"), "[]");
            string sLista = Path.Combine("TXT", "VTEX_ProdutosSemSKUEstoque.txt");

            Executar("U", () => File.Exists(sLista));

            Assert.True(File.Exists(sLista), string.Join("\n", lMensagens));
            Assert.StartsWith("7891000300202\tPRODUTO 7891000300202", File.ReadAllText(sLista));
        }
    }
}
