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
        public VtexTests(StandIn oFixture) : base(oFixture, Publicas.enumeCommerce.VTEX)
        {
            Directory.CreateDirectory(Path.Combine(sPedidos, "vtex"));
        }

        void Configurar(bool bVenda, bool bEstoque)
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
                oAtivo.Preco = false;
                oAtivo.Cadastrar = false;
                oAtivo.Correio = false;
            });
        }

        string Vtex(string sRota)
        {
            using (WebClient oWeb = new WebClient())
            {
                oWeb.Headers.Add("x-vtex-api-appToken", Token);
                return oWeb.DownloadString("http://127.0.0.1:" + iPorta + "/vtex/api/" + sRota);
            }
        }

        /// <summary>An e-commerce promotion holding the products (code, stock, price), shared by every store.</summary>
        void Promocao(params object[] aProdutos)
        {
            Executa("DELETE FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = 'VT1' DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO = 'VT1' " +
                    "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_TABELA, FLAG_SHARE, FLAG_ECOMMERCE, COD_ECOMMERCE) " +
                    "VALUES ('VT1', 'SITE', @INI, @FIM, 'A', 'P', 'M', 'S', '14')",
                    "@INI", DateTime.Today.AddDays(-1), "@FIM", DateTime.Today.AddDays(2));
            for (int i = 0; i < aProdutos.Length; i += 3)
                Executa("DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @COD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @COD " +
                        "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO) VALUES (@COD, 'PRODUTO ' + @COD, 'Produto ' + @COD) " +
                        "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, VALOR_VENDA) VALUES (@COD, '0001', @QTD, @PRECO) " +
                        "INSERT INTO TB_PROMO_PRODUTO (COD_PRODUTO, COD_PROMOCAO, VLR_FINAL, STATUS_PRODUTO, QTD_COMPRE, QTD_PAGUE) VALUES (@COD, 'VT1', @PRECO, 'A', 0, 0)",
                        "@COD", aProdutos[i], "@QTD", Convert.ToDecimal(aProdutos[i + 1]), "@PRECO", Convert.ToDecimal(aProdutos[i + 2]));
        }

        [Fact]
        public void PedidoProntoParaManuseioEntraNoBancoEComecaOManuseio()
        {
            Configurar(true, false);
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "v501-01.json"), string.Format(CultureInfo.InvariantCulture,
                "{{\"orderId\":\"v501-01\",\"sequence\":\"501\",\"status\":\"ready-for-handling\",\"creationDate\":\"{0:yyyy-MM-ddTHH:mm:ss}-03:00\",\"value\":2600," +
                "\"totals\":[{{\"id\":\"Items\",\"value\":2600}},{{\"id\":\"Discounts\",\"value\":0}},{{\"id\":\"Shipping\",\"value\":0}}]," +
                "\"items\":[{{\"id\":\"1\",\"refId\":\"7891000100103\",\"ean\":\"7891000100103\",\"name\":\"Produto A\",\"quantity\":2,\"price\":1050,\"listPrice\":1050,\"sellingPrice\":1050}}," +
                "{{\"id\":\"2\",\"refId\":\"7891000100202\",\"ean\":\"7891000100202\",\"name\":\"Produto B\",\"quantity\":1,\"price\":500,\"listPrice\":500,\"sellingPrice\":500}}]," +
                "\"clientProfileData\":{{\"firstName\":\"Maria\",\"lastName\":\"da Silva\",\"document\":\"12345678909\",\"phone\":\"+5511988887777\"}}," +
                "\"shippingData\":{{\"address\":{{\"receiverName\":\"Maria\",\"postalCode\":\"01001000\",\"city\":\"Sao Paulo\",\"state\":\"SP\",\"street\":\"Rua A\",\"number\":\"10\",\"neighborhood\":\"Centro\"}}," +
                "\"logisticsInfo\":[{{\"itemIndex\":0,\"sellingPrice\":0,\"deliveryIds\":[{{\"courierId\":\"1\",\"courierName\":\"Correios\"}}]}}]}}}}",
                DateTime.Now));

            Executar("D", () => Ler(SqlVenda, "v501-01").Rows.Count > 0 && Vtex("oms/pvt/orders/v501-01").Contains("\"handling\""));

            DataTable dtVenda = Ler(SqlVenda, "v501-01");
            Assert.True(dtVenda.Rows.Count == 1, string.Join("\n", lMensagens));
            Assert.Equal(26m, Convert.ToDecimal(dtVenda.Rows[0]["VLR_VENDA"]));
            Assert.Equal("501", dtVenda.Rows[0]["IDE_PEDIDO"].ToString().Trim());
            Assert.Equal("22", dtVenda.Rows[0]["COD_ATENDENTE"].ToString().Trim());
            DataTable dtItens = Ler(SqlItens, "v501-01");
            Assert.Equal(2, dtItens.Rows.Count);
            Assert.Equal("7891000100103", dtItens.Rows[0]["COD_PRODUTO"].ToString().Trim());
            Assert.Equal(2m, Convert.ToDecimal(dtItens.Rows[0]["QTD_PEDIDO"]));
            Assert.Equal(21m, Convert.ToDecimal(dtItens.Rows[0]["VLR_LIQUIDO"]));
            Assert.Contains("\"handling\"", Vtex("oms/pvt/orders/v501-01"));
            Assert.Equal("{\"list\":[],\"paging\":{\"total\":0,\"pages\":0,\"currentPage\":1}}", Vtex("oms/pvt/orders?f_status=ready-for-handling&page=1"));
        }

        [Fact]
        public void EstoqueDaPromocaoEnviadoAoSkuDoCatalogo()
        {
            Configurar(false, true);
            Promocao("7891000300101", 7, 12.90m);
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "catalogo.json"), "[{\"RefId\":\"7891000300101\",\"Id\":50,\"SkuId\":500}]");

            Executar("U", () => Vtex("logistics/pvt/inventory/skus/500").Contains("totalQuantity"));

            Assert.True(Vtex("logistics/pvt/inventory/skus/500").Contains("\"warehouseId\":\"1\",\"totalQuantity\":7"), string.Join("\n", lMensagens));
        }

        [Fact]
        public void ProdutoForaDoCatalogoFicaNaListaSemSku()
        {
            Configurar(false, true);
            Promocao("7891000300202", 3, 5m);
            File.WriteAllText(Path.Combine(sPedidos, "vtex", "catalogo.json"), "[]");
            string sLista = Path.Combine("TXT", "VTEX_ProdutosSemSKUEstoque.txt");

            Executar("U", () => File.Exists(sLista));

            Assert.True(File.Exists(sLista), string.Join("\n", lMensagens));
            Assert.StartsWith("7891000300202\tPRODUTO 7891000300202", File.ReadAllText(sLista));
        }
    }
}
