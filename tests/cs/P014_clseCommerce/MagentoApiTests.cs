/*
 * Tests for Magento REST run through the worker against the shop fixture's Magento routes.
 * Configurar always turns price and stock sending on and then seeds a promotion product, so every
 * test has one product to send. Produto fetches its own admin token and reads the product by SKU,
 * returning null on 404. The tests cover a complete order being downloaded, price and stock sent
 * by SKU, a changed price sent in a later round, and a refused password that leaves the product
 * absent.
 */
using System;
using System.IO;
using System.Net;
using Auxiliares;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// Magento (REST) through the facade's worker: with the admin token, its complete orders downloaded into
    /// the sale tables, and the store's promotion products for this platform sent as price and stock changes
    /// by SKU, against the shop stand-in's Magento routes.
    /// </summary>
    public class MagentoApiTests : Canal
    {
        public MagentoApiTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.MagentoAPI)
        {
        }

        void Configurar(string sSenha, bool bVenda = false)
        {
            Configurar("/magento/", oAtivo =>
            {
                oAtivo.Usuario = "admin";
                oAtivo.Senha = sSenha;
                oAtivo.Token = "";
                oAtivo.VendedorPadrao = "22";
                oAtivo.ContatoPadrao = "1";
                oAtivo.Venda = bVenda;
                oAtivo.Preco = true;
                oAtivo.Estoque = true;
            });
            // This runs after every account setup, so even the order test has this product queued.
            // It gives stock 7, list price 15 and promotion price 12.90.
            Promocao("7891000900101", 7, 15m, 12.90m);
        }

        /// <summary>The product as the stand-in on iPorta holds it (after sCorpo, when given, is put), read with a token of its own; null when it has none.</summary>
        internal static string Produto(int iPorta, string sSku, string sCorpo = null)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("Content-Type", "application/json");
                // The token route answers with a JSON string, so the surrounding quotes are
                // trimmed before the token goes into the bearer header.
                string sToken = oWeb.UploadString("http://127.0.0.1:" + iPorta + "/magento/rest/V1/integration/admin/token", "{\"username\":\"admin\",\"password\":\"" + Token + "\"}").Trim('"');
                oWeb.Headers.Add("Authorization", "Bearer " + sToken);
                try
                {
                    // When sCorpo is given, it is PUT first, so the GET that follows reads the
                    // product as changed.
                    if (sCorpo != null)
                        oWeb.UploadString("http://127.0.0.1:" + iPorta + "/magento/rest/V1/products/" + sSku, "PUT", sCorpo);
                    return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/magento/rest/V1/products/" + sSku);
                }
                catch (WebException ex) when ((ex.Response as HttpWebResponse)?.StatusCode == HttpStatusCode.NotFound)
                {
                    // Only 404 becomes null; other error statuses reach the caller.
                    return null;
                }
            }
        }

        [Fact]
        public void PedidoCompletoEntraNoBanco()
        {
            Configurar(Token, true);
            Directory.CreateDirectory(Path.Combine(sPedidos, "magento"));
            // The sale is looked up by increment_id "000000501" and checked against entity number
            // 501. Items total 2 × 10.5 + 5 = 26, equal to grand_total.
            File.WriteAllText(Path.Combine(sPedidos, "magento", "501.json"), "{\"entity_id\":501,\"increment_id\":\"000000501\",\"status\":\"complete\"," +
                "\"created_at\":\"" + DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "\",\"grand_total\":26,\"subtotal\":26,\"discount_amount\":0,\"shipping_amount\":0," +
                "\"customer_email\":\"maria@exemplo.com\",\"customer_firstname\":\"Maria\",\"customer_lastname\":\"da Silva\",\"customer_taxvat\":\"12345678909\"," +
                "\"billing_address\":{\"street\":[\"Rua A\",\"10\",\"\",\"Centro\"],\"city\":\"Sao Paulo\",\"region\":\"Sao Paulo\",\"region_code\":\"SP\",\"postcode\":\"01001000\",\"telephone\":\"11988887777\"}," +
                "\"items\":[{\"item_id\":1,\"order_id\":501,\"sku\":\"7891000100103\",\"name\":\"Produto A\",\"qty_ordered\":2,\"price\":10.5,\"original_price\":10.5,\"discount_amount\":0}," +
                "{\"item_id\":2,\"order_id\":501,\"sku\":\"7891000100202\",\"name\":\"Produto B\",\"qty_ordered\":1,\"price\":5,\"original_price\":5,\"discount_amount\":0}]}");

            Executar("D", () => Ler(SqlVenda, "000000501").Rows.Count > 0);

            ConferirVendaOms("000000501", "501");
        }

        [Fact]
        public void PrecoEEstoqueEnviadosPeloSku()
        {
            Configurar(Token);

            // Until the worker has created the SKU, Produto returns null and the wait continues.
            Executar("U", () => Produto(iPorta, "7891000900101") != null);

            string sProduto = Produto(iPorta, "7891000900101");
            Assert.True(sProduto != null, string.Join("\n", lMensagens));
            Assert.Contains("\"price\":12.9", sProduto);
            // A stock of 7 must appear as stock_item qty 7, with no other fields inside the
            // object.
            Assert.Contains("\"stock_item\":{\"qty\":7}", sProduto);
        }

        /// <summary>One worker, two rounds: the second, after the promotion price changed, logs in again and sends the new price.</summary>
        [Fact]
        public void PrecoAlteradoEnviadoNaRodadaSeguinte()
        {
            Configurar(Token);
            // SecondsTimeOut is set to 1 on the facade for this run only.
            oeCommerce.SecondsTimeOut = 1;
            bool bAlterado = false;

            Executar("U", () =>
            {
                // A missing product reads as an empty string, so the Contains checks stay false
                // instead of throwing.
                string sAtual = Produto(iPorta, "7891000900101") ?? "";
                // The promotion price is changed only after the first price (12.9) is seen on the
                // shop, and bAlterado keeps the update from running more than once.
                if (!bAlterado && sAtual.Contains("\"price\":12.9"))
                {
                    Executa("UPDATE TB_PROMO_PRODUTO SET VLR_FINAL = 11.5 WHERE COD_PROMOCAO = 'EC1'");
                    bAlterado = true;
                }
                // The wait ends only once the changed price of 11.5 has reached the shop, in a
                // later round of the same worker.
                return bAlterado && sAtual.Contains("\"price\":11.5");
            });

            Assert.True(bAlterado, string.Join("\n", lMensagens));
            Assert.Contains("\"price\":11.5", Produto(iPorta, "7891000900101"));
            // No authorization error may be logged in the later round.
            Assert.False(Mensagem("isn't authorized"), string.Join("\n", lMensagens));
        }

        [Fact]
        public void SenhaRecusadaNadaEEnviado()
        {
            Configurar("outra");

            // The wait ends when the wrong-password message is logged, and the product must not
            // exist on the shop.
            Executar("U", () => Mensagem("sign-in was incorrect"));

            Assert.True(Mensagem("sign-in was incorrect"), string.Join("\n", lMensagens));
            Assert.Null(Produto(iPorta, "7891000900101"));
        }
    }
}
