/*
 * Drives the e-commerce worker's download ("D") for NAPP: each test writes an order file into the
 * shop's data folder with Pedido, runs the worker through Baixar until a stop condition holds,
 * then reads the sale tables with Ler and the shop's order feed with Feed. A sale row and an empty
 * feed ("[]") together mark an order as downloaded and acknowledged. An order left in the feed
 * marks one that was refused or never read. The settings written by Configurar, and the sDocumento
 * field read by Pedido, must be set before the order file is written and the worker is run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Almevik;
using Auxiliares;
using clseCommerce;
using Conexao;
using Tests.P021Banco;
using Xunit;

namespace Tests.P014
{
    /// <summary>
    /// The e-commerce worker as the background services (077, 078) start it: the facade lists the
    /// store's active platforms from TB_ECOMMERCE_CONFIG and runs NAPP's download against the NAPP
    /// stand-in (stubs/Loja), whose orders each test writes into its data folder, into the database stand-in.
    /// </summary>
    public class PedidosTests : Canal
    {
        /// <summary>
        /// Passes NAPP as the platform, so the base writes and reads NAPP's configuration.
        /// </summary>
        public PedidosTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.NAPP)
        {
        }

        /// <summary>NAPP's settings as its settings screen writes them.</summary>
        void Configurar(string sToken, string sVendedor)
        {
            // "/v2/" is the route the shop's URL is built on. Feed below reads the same route.
            Configurar("/v2/", oAtivo =>
            {
                oAtivo.Token = sToken;
                // The seller code that downloaded sales are booked under.
                // SemVendedorPadraoNadaEBaixado shows that an empty value stops the download with
                // an error.
                oAtivo.VendedorPadrao = sVendedor;
                oAtivo.ContatoPadrao = "1";
                oAtivo.Venda = true;
            });
        }

        /// <summary>The buyer's CPF in the orders Pedido writes.</summary>
        string sDocumento = "123.456.789-09";

        /// <summary>An order as NAPP's order detail gives it: each item is (EAN, quantity, unit price).</summary>
        void Pedido(int iPedido, string sStatus, decimal dDesconto, params object[] aItens)
        {
            // Each item becomes one JSON object. dItens sums the item totals, which fill the
            // order's "items" amount and its total.
            var sItens = new List<string>();
            decimal dItens = 0;
            // aItens is read in triples (EAN, quantity, unit price), so its length must be a
            // multiple of three.
            for (int i = 0; i < aItens.Length; i += 3)
            {
                // Line total = quantity × unit price. For example, ("7891000100103", 2, 10.50m)
                // gives 21.00.
                decimal dTotal = Convert.ToDecimal(aItens[i + 1]) * Convert.ToDecimal(aItens[i + 2]);
                dItens += dTotal;
                // InvariantCulture makes the decimals come out with a dot (10.50, not 10,50)
                // whatever the machine's culture, so the JSON stays valid.
                sItens.Add(string.Format(System.Globalization.CultureInfo.InvariantCulture,
                    "{{\"name\":\"Produto {0}\",\"external_sku\":\"S{0}\",\"quantity\":{1},\"sku\":{{\"sku\":\"S{0}\",\"ean\":\"{0}\"}},\"values_amount\":{{\"unit\":{2},\"total\":{3}}}}}",
                    aItens[i], aItens[i + 1], aItens[i + 2], dTotal));
            }
            // The file is named after the order number, e.g. 1001.json. The order total is dItens
            // − dDesconto: 21 + 5 − 2.60 = 23.40 for order 1002.
            File.WriteAllText(Path.Combine(sPedidos, iPedido + ".json"), string.Format(System.Globalization.CultureInfo.InvariantCulture,
                "{{\"code\":\"P{0}\",\"date\":\"{1:yyyy-MM-ddTHH:mm:ss}\",\"status\":\"{2}\"," +
                "\"values_amount\":{{\"discount\":{3},\"items\":{4},\"change\":0,\"total\":{5}}}," +
                "\"shipping\":{{\"type\":\"DELIVERY\",\"address\":{{\"receiver_name\":\"Maria\",\"street\":\"Rua A\",\"number\":\"10\",\"neighborhood\":\"Centro\",\"city\":\"Sao Paulo\",\"state\":\"SP\",\"zip_code\":\"01001000\"}}}}," +
                "\"customer\":{{\"name\":\"Maria da Silva\",\"document\":\"{7}\",\"email\":\"maria{0}@exemplo.com\"}}," +
                "\"items\":[{6}]}}",
                iPedido, DateTime.Now, sStatus, dDesconto, dItens, dItens - dDesconto, string.Join(",", sItens), sDocumento));
        }

        /// <summary>
        /// The worker is run in download mode and keeps going until bAte returns true, or until the
        /// shared Executar gives up.
        /// </summary>
        void Baixar(Func<bool> bAte)
        {
            Executar("D", bAte);
        }

        /// <summary>
        /// Reads up to ten pending orders from the feed, with the token as the integration-token
        /// header. The tests treat "[]" as every written order having been acknowledged.
        /// </summary>
        string Feed(string sToken)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("integration-token", sToken);
                return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/v2/orders/feed?limit=10");
            }
        }

        [Fact]
        public void PedidoPagoDaLojaEntraNoBancoEConfirma()
        {
            Configurar(Token, "22");
            Pedido(1001, "PAYMENT_APPROVED", 0, "7891000100103", 2, 10.50m, "7891000100202", 1, 5m);

            // Both conditions are awaited. A sale row alone can appear before the order is
            // confirmed to the shop.
            Baixar(() => Ler(SqlVenda, "1001").Rows.Count > 0 && Feed(Token) == "[]");

            DataTable dtVenda = Ler(SqlVenda, "1001");
            Assert.True(dtVenda.Rows.Count == 1, string.Join("\n", lMensagens));
            // 26 = 2 × 10.50 + 1 × 5 with no discount, as Pedido computes it.
            Assert.Equal(26m, Convert.ToDecimal(dtVenda.Rows[0]["VLR_VENDA"]));
            Assert.Equal("P1001", dtVenda.Rows[0]["IDE_PEDIDO"].ToString().Trim());
            Assert.Equal("22", dtVenda.Rows[0]["COD_ATENDENTE"].ToString().Trim());
            // Only checks that the sale has some customer, found or created from the buyer's CPF.
            Assert.NotEqual("", dtVenda.Rows[0]["COD_CLIENTE"].ToString().Trim());
            DataTable dtItens = Ler(SqlItens, "1001");
            Assert.Equal(2, dtItens.Rows.Count);
            Assert.Equal("7891000100103", dtItens.Rows[0]["COD_PRODUTO"].ToString().Trim());
            Assert.Equal(2m, Convert.ToDecimal(dtItens.Rows[0]["QTD_PEDIDO"]));
            // 21 = 2 × 10.50. With no discount the line's net value is its full total.
            Assert.Equal(21m, Convert.ToDecimal(dtItens.Rows[0]["VLR_LIQUIDO"]));
            Assert.Equal("[]", Feed(Token));
        }

        [Fact]
        public void DescontoDoPedidoRateadoNosItens()
        {
            Configurar(Token, "22");
            Pedido(1002, "PAYMENT_APPROVED", 2.60m, "7891000100103", 2, 10.50m, "7891000100202", 1, 5m);

            Baixar(() => Ler(SqlItens, "1002").Rows.Count == 2 && Feed(Token) == "[]");

            DataTable dtItens = Ler(SqlItens, "1002");
            Assert.True(dtItens.Rows.Count == 2, string.Join("\n", lMensagens));
            // The 2.60 discount is split by each line's share of 26. The first line gets 21/26 ×
            // 2.60 = 2.10, so 21 − 2.10 = 18.90. The second gets 5/26 × 2.60 = 0.50, so 5 − 0.50 =
            // 4.50.
            Assert.Equal(18.90m, Convert.ToDecimal(dtItens.Rows[0]["VLR_LIQUIDO"]));
            Assert.Equal(4.50m, Convert.ToDecimal(dtItens.Rows[1]["VLR_LIQUIDO"]));
            // 18.90 + 4.50 = 23.40, the order's total after the discount.
            Assert.Equal(23.40m, Convert.ToDecimal(Ler(SqlVenda, "1002").Rows[0]["VLR_VENDA"]));
            // The sale's item keeps the line's share of the discount, not that share times the quantity.
            Assert.Equal(2.10m, Convert.ToDecimal(Ler("SELECT VLR_DESC_2 FROM TB_ECOMD WHERE NRO_ECOMMERCE = @PEDIDO ORDER BY COD_PRODUTO", "1002").Rows[0]["VLR_DESC_2"]));
        }

        /// <summary>A customer already registered under the buyer's CPF, with no consumer record yet, gets the order; no second customer is made.</summary>
        [Fact]
        public void ClienteDoCpfSemConsumidorRecebeOPedido()
        {
            Configurar(Token, "22");
            // xUnit builds a new class instance for each test, so this CPF only affects this
            // test's order.
            sDocumento = "987.654.321-00";
            // Clears any earlier run's rows, then registers customer 9000001 under the CPF's
            // digits ("987.654.321-00" → "98765432100"), with no TB_CONSUMIDOR_PRINC row.
            Executa("DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = '9000001' DELETE FROM TB_CLIENTE WHERE CNPJ_CPF = '98765432100' " +
                    "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE, CNPJ_CPF) " +
                    "VALUES ('9000001', 'MARIA DA SILVA', 'MARIA', 1, GETDATE(), 'N', '', 'A', '98765432100')");
            Pedido(1006, "PAYMENT_APPROVED", 0, "7891000100103", 1, 10.50m);

            Baixar(() => Ler(SqlVenda, "1006").Rows.Count > 0 && Feed(Token) == "[]");

            DataTable dtVenda = Ler(SqlVenda, "1006");
            Assert.True(dtVenda.Rows.Count == 1, string.Join("\n", lMensagens));
            Assert.Equal("9000001", dtVenda.Rows[0]["COD_CLIENTE"].ToString().Trim());
            // Exactly one customer holds the CPF afterwards, so the download added none.
            Assert.Equal(1, Ler("SELECT COD_CLIENTE FROM TB_CLIENTE WHERE CNPJ_CPF = @PEDIDO", "98765432100").Rows.Count);
        }

        [Fact]
        public void PedidoJaFaturadoSoEConfirmado()
        {
            Configurar(Token, "22");
            // An order already INVOICED at the shop is only acknowledged. No sale is written.
            Pedido(1003, "INVOICED", 0, "7891000100103", 1, 10.50m);

            // Only the feed is awaited, since no sale row is expected.
            Baixar(() => Feed(Token) == "[]");

            Assert.Equal("[]", Feed(Token));
            Assert.Equal(0, Ler(SqlVenda, "1003").Rows.Count);
        }

        [Fact]
        public void SemVendedorPadraoNadaEBaixado()
        {
            // An empty seller code makes the worker log an error instead of downloading.
            Configurar(Token, "");
            Pedido(1004, "PAYMENT_APPROVED", 0, "7891000100103", 1, 10.50m);

            Baixar(() => Mensagem("Vendedor Padrao nao Cadastrado"));

            Assert.Contains(lMensagens, m => m.StartsWith("ERRO ") && m.Contains("Vendedor Padrao nao Cadastrado"));
            // The refused order is never acknowledged, so it stays in the feed.
            Assert.Contains("\"order_id\":1004", Feed(Token));
            Assert.Equal(0, Ler(SqlVenda, "1004").Rows.Count);
        }

        [Fact]
        public void ServicoPausadoNaoBaixaAteSerRetomado()
        {
            Configurar(Token, "22");
            Pedido(1005, "PAYMENT_APPROVED", 0, "7891000100103", 1, 10.50m);
            // bSuspend and bTerminar are static, so they are shared with every other test. The
            // finally block resets both.
            eCommerce.bSuspend = true;
            try
            {
                // The worker's Executar is run on its own background thread, with "D" as the start
                // argument, so the test can watch its status while it runs.
                Thread oThread = new Thread(oeCommerce.Executar) { IsBackground = true };
                oThread.Start("D");
                Stopwatch oTempo = Stopwatch.StartNew();
                // Waits up to 10 s for the thread to leave AtZero. The status it settles in must
                // be Suspended.
                while (oeCommerce._tsStatus != eCommerce.ThreadStatus.AtZero && oTempo.Elapsed < TimeSpan.FromSeconds(10))
                    Thread.Sleep(100);
                Assert.Equal(eCommerce.ThreadStatus.Suspended, oeCommerce._tsStatus);
                // Gives a suspended worker a second in which it could have downloaded. The order
                // still in the feed shows that it did not.
                Thread.Sleep(1000);
                Assert.Contains("\"order_id\":1005", Feed(Token));

                eCommerce.bSuspend = false;
                // Uses the same stopwatch, so the 60 s limit counts the earlier wait too.
                while (Ler(SqlVenda, "1005").Rows.Count == 0 && oTempo.Elapsed < TimeSpan.FromSeconds(60))
                    Thread.Sleep(500);
                // bTerminar asks the loop to end. Join must return within 30 s, and the thread
                // must report Stopped.
                eCommerce.bTerminar = true;
                Assert.True(oThread.Join(30000));
                Assert.Equal(eCommerce.ThreadStatus.Stopped, oeCommerce._tsStatus);
                // Exactly one row, so resuming did not download the order twice.
                Assert.Equal(1, Ler(SqlVenda, "1005").Rows.Count);
            }
            finally
            {
                eCommerce.bSuspend = false;
                eCommerce.bTerminar = false;
            }
        }

        [Fact]
        public void PlataformaInativaNaoEstaAtiva()
        {
            // Marks every platform of store 0001 inactive, not only NAPP. Ativo() then reports
            // false and the Ativos list is empty.
            Executa("UPDATE TB_ECOMMERCE_CONFIG SET STATUS_ECOMMERCE = 'I' WHERE COD_LOJA = '0001'");

            Assert.False(oeCommerce.Ativo());
            Assert.Empty(oeCommerce.Ativos);
        }
    }
}
