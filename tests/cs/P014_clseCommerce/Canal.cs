using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Globalization;
using System.IO;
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
    /// A store with one active platform (TB_ECOMMERCE_CONFIG) as the background services (077, 078) run
    /// it: its settings in Dados.cfg point at the database stand-in, the shop stand-in (stubs/Loja) runs
    /// on a free port with the data folder sPedidos, and the facade's worker downloads or uploads.
    /// </summary>
    public abstract class Canal : IClassFixture<StandIn>, IDisposable
    {
        protected const string Token = "token-teste";
        protected readonly StandIn oBanco;
        /// <summary>
        /// Captured before the constructor changes the current directory, so Dispose can put it
        /// back.
        /// </summary>
        readonly string sAnterior = Environment.CurrentDirectory;
        /// <summary>
        /// A GUID without hyphens makes the folder unique per instance, so fixtures never share
        /// settings or orders.
        /// </summary>
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "ecommerce_" + Guid.NewGuid().ToString("N"));
        protected readonly string sPedidos;
        protected readonly int iPorta;
        readonly Process oLoja;
        /// <summary>
        /// Messages are added from the worker's thread, so adding and searching lock on the list
        /// itself.
        /// </summary>
        protected readonly List<string> lMensagens = new List<string>();
        protected readonly eCommerce oeCommerce;
        /// <summary>
        /// The platform seeded in TB_ECOMMERCE_CONFIG; Configurar and Promocao use it.
        /// </summary>
        readonly Publicas.enumeCommerce eCanal;

        protected Canal(StandIn oFixture, Publicas.enumeCommerce eCanal)
        {
            this.eCanal = eCanal;
            oBanco = oFixture;
            // Seeding needs the structured database, so every test of the class fails here at once
            // if it cannot be prepared.
            Assert.True(oBanco.Estruturar());
            sPedidos = Path.Combine(sPasta, "pedidos");
            Directory.CreateDirectory(sPedidos);
            // The files written next are placed in this folder, which stays the process's current
            // directory until Dispose.
            Environment.CurrentDirectory = sPasta;
            string sDados = Path.Combine(sPasta, "Dados.cfg");
            foreach (string sSecao in new[] { "IXROVEL", "Online" })
                foreach (string[] aChave in new[] { new[] { "IP", "127.0.0.1," + oBanco.Porta }, new[] { "Porta", oBanco.Porta.ToString() }, new[] { "User", "sa" }, new[] { "Senha", "senha" }, new[] { "Banco", StandIn.Loja } })
                {
                    // Each value is stored as Cript's output with 'X', not as plain text.
                    string sValor = Publicas.objAUX.Cript(aChave[1], 'X');
                    Publicas.objINI.VarIni(sSecao, aChave[0], ref sValor, sDados, "W");
                }
            string sLoja = "0001", sVerifica = "N";
            Publicas.objINI.VarIni("Contrato", "Loja", ref sLoja, sDados, "W");
            Publicas.objINI.VarIni("PING", "Verifica", ref sVerifica, Path.Combine(sPasta, "online.ini"), "W");
            ProPublicas.sUser = "ADMIN";
            ProPublicas.sCodLoja = "";
            // This seed can be rerun: the company is inserted only when missing, its fields are
            // always updated, and store 0001's platform rows are replaced by this single active
            // one, coded by the enum's description and named by the enum.
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " +
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " +
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = GETDATE(), IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001' " +
                    "DELETE FROM TB_ECOMMERCE_CONFIG WHERE COD_LOJA = '0001' " +
                    "INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES (@COD, @DSC, 'A', '0001', GETDATE())",
                    "@COD", Publicas.EnumDescription(eCanal), "@DSC", eCanal.ToString());

            // The port is chosen fresh for each instance; the order folder is quoted because the
            // temp path may contain spaces.
            iPorta = StandIn.PortaLivre();
            oLoja = StandIn.Iniciar("Loja", iPorta + " \"" + sPedidos + "\" " + Token);

            // The handler prefixes "ERRO " to error messages, so Mensagem("ERRO") finds them.
            oeCommerce = new eCommerce { ConectarEm = Auxiliar.TipoConexao.Local };
            oeCommerce.DisplayMessage += (sTexto, bErro) => { lock (lMensagens) lMensagens.Add((bErro ? "ERRO " : "") + sTexto); };
        }

        /// <summary>The platform's settings as its settings screen writes them (sURL under the stand-in), and the store's active platforms read back.</summary>
        protected void Configurar(string sURL, Action<eCommerce.eCommerceAtivos> oAjuste)
        {
            // Ativo loads the active platforms before DadosConfiguracao looks up this platform's
            // index, which is asserted non-negative before Ativos is indexed.
            Assert.True(oeCommerce.Ativo());
            int i = oeCommerce.DadosConfiguracao(eCanal, "R");
            Assert.True(i >= 0);
            oeCommerce.Ativos[i].URL = "http://127.0.0.1:" + iPorta + sURL;
            oAjuste(oeCommerce.Ativos[i]);
            // "W" stores the adjusted entry, and the second Ativo reloads the list from what was
            // stored.
            oeCommerce.DadosConfiguracao(eCanal, "W");
            Assert.True(oeCommerce.Ativo());
        }

        /// <summary>Runs the worker ("D" downloads, as 077 starts it; "U" uploads) on a thread of its own until bAte holds or iSegundos pass, then stops it as the services do.</summary>
        protected void Executar(string sIntegracao, Func<bool> bAte, int iSegundos = 60)
        {
            // The services run in a pt-BR process, and the platforms read decimals written with a comma so.
            Thread oThread = new Thread(oeCommerce.Executar) { IsBackground = true, CurrentCulture = new CultureInfo("pt-BR") };
            // sIntegracao reaches eCommerce.Executar as the thread's start parameter.
            oThread.Start(sIntegracao);
            Stopwatch oTempo = Stopwatch.StartNew();
            // Polls every 500 ms. On timeout the worker is still stopped and the test goes on, so
            // the caller's own assertions report what is missing.
            while (!bAte() && oTempo.Elapsed < TimeSpan.FromSeconds(iSegundos))
                Thread.Sleep(500);
            // bTerminar is static and shared by every eCommerce instance. It is cleared after the
            // join so later runs are not stopped at once; Dispose also clears it in case an
            // assertion throws in between.
            eCommerce.bTerminar = true;
            Assert.True(oThread.Join(30000));
            eCommerce.bTerminar = false;
            // The worker must end in TerminateZero, not merely stop.
            Assert.Equal(eCommerce.ThreadStatus.TerminateZero, oeCommerce._tsStatus);
        }

        /// <summary>An e-commerce promotion shared by every store, holding the products (code, stock, price, promotion price).</summary>
        protected void Promocao(params object[] aProdutos)
        {
            // Promotion EC1 is valid from yesterday to two days ahead, so it is active whenever
            // the test runs; any earlier EC1 and its products are removed first.
            Executa("DELETE FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = 'EC1' DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO = 'EC1' " +
                    "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_TABELA, FLAG_SHARE, FLAG_ECOMMERCE, COD_ECOMMERCE) " +
                    "VALUES ('EC1', 'SITE', @INI, @FIM, 'A', 'P', 'M', 'S', @CANAL)",
                    "@INI", DateTime.Today.AddDays(-1), "@FIM", DateTime.Today.AddDays(2), "@CANAL", Publicas.EnumDescription(eCanal));
            // aProdutos is read in groups of four, so ("7891000100103", 10, 12.5, 10.5) gives
            // stock 10, price 12.50 and promotion price 10.50; the length must be a multiple of
            // four.
            for (int i = 0; i < aProdutos.Length; i += 4)
                Executa("DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @COD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @COD " +
                        "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, DSC_TECNICO) VALUES (@COD, 'PRODUTO ' + @COD, 'Produto ' + @COD) " +
                        "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, VALOR_VENDA) VALUES (@COD, '0001', @QTD, @PRECO) " +
                        "INSERT INTO TB_PROMO_PRODUTO (COD_PRODUTO, COD_PROMOCAO, VLR_FINAL, STATUS_PRODUTO, QTD_COMPRE, QTD_PAGUE) VALUES (@COD, 'EC1', @PROMO, 'A', 0, 0)",
                        "@COD", aProdutos[i], "@QTD", Convert.ToDecimal(aProdutos[i + 1]), "@PRECO", Convert.ToDecimal(aProdutos[i + 2]), "@PROMO", Convert.ToDecimal(aProdutos[i + 3]));
        }

        /// <summary>A ready-for-handling order as the order management API (VTEX's, FarmaciaAPP's) gives it: 2 x 10.50 and 1 x 5.00, values in cents.</summary>
        protected void PedidoOms(string sCanal, string sPedido, string sSequencia)
        {
            Directory.CreateDirectory(Path.Combine(sPedidos, sCanal));
            // Braces are doubled for string.Format. The date is written in invariant culture with
            // a literal -03:00 offset, and the item total is 2×1050 + 1×500 = 2600 cents.
            File.WriteAllText(Path.Combine(sPedidos, sCanal, sPedido + ".json"), string.Format(CultureInfo.InvariantCulture,
                "{{\"orderId\":\"{1}\",\"sequence\":\"{2}\",\"status\":\"ready-for-handling\",\"creationDate\":\"{0:yyyy-MM-ddTHH:mm:ss}-03:00\",\"value\":2600," +
                "\"totals\":[{{\"id\":\"Items\",\"value\":2600}},{{\"id\":\"Discounts\",\"value\":0}},{{\"id\":\"Shipping\",\"value\":0}}]," +
                "\"items\":[{{\"id\":\"1\",\"refId\":\"7891000100103\",\"ean\":\"7891000100103\",\"name\":\"Produto A\",\"quantity\":2,\"price\":1050,\"listPrice\":1050,\"sellingPrice\":1050}}," +
                "{{\"id\":\"2\",\"refId\":\"7891000100202\",\"ean\":\"7891000100202\",\"name\":\"Produto B\",\"quantity\":1,\"price\":500,\"listPrice\":500,\"sellingPrice\":500}}]," +
                "\"clientProfileData\":{{\"firstName\":\"Maria\",\"lastName\":\"da Silva\",\"document\":\"12345678909\",\"phone\":\"+5511988887777\"}}," +
                "\"shippingData\":{{\"address\":{{\"receiverName\":\"Maria\",\"postalCode\":\"01001000\",\"city\":\"Sao Paulo\",\"state\":\"SP\",\"street\":\"Rua A\",\"number\":\"10\",\"neighborhood\":\"Centro\"}}," +
                "\"logisticsInfo\":[{{\"itemIndex\":0,\"sellingPrice\":0,\"deliveryIds\":[{{\"courierId\":\"1\",\"courierName\":\"Correios\"}}]}}]}}}}",
                DateTime.Now, sPedido, sSequencia));
        }

        /// <summary>The order PedidoOms wrote, as the download must leave it in TB_ECOMC, TB_ORCAMENTOS and TB_ITENS_ORCAMENTO.</summary>
        protected void ConferirVendaOms(string sPedido, string sSequencia)
        {
            // If the sale is missing, the messages gathered so far become the failure text.
            DataTable dtVenda = Ler(SqlVenda, sPedido);
            Assert.True(dtVenda.Rows.Count == 1, string.Join("\n", lMensagens));
            // 2600 cents stored as 26.00.
            Assert.Equal(26m, Convert.ToDecimal(dtVenda.Rows[0]["VLR_VENDA"]));
            Assert.Equal(sSequencia, dtVenda.Rows[0]["IDE_PEDIDO"].ToString().Trim());
            Assert.Equal("22", dtVenda.Rows[0]["COD_ATENDENTE"].ToString().Trim());
            DataTable dtItens = Ler(SqlItens, sPedido);
            // SqlItens orders by COD_PRODUTO, so row 0 is product ...103, whose net value is 2 ×
            // 10.50 = 21.
            Assert.Equal(2, dtItens.Rows.Count);
            Assert.Equal("7891000100103", dtItens.Rows[0]["COD_PRODUTO"].ToString().Trim());
            Assert.Equal(2m, Convert.ToDecimal(dtItens.Rows[0]["QTD_PEDIDO"]));
            Assert.Equal(21m, Convert.ToDecimal(dtItens.Rows[0]["VLR_LIQUIDO"]));
        }

        /// <summary>
        /// A substring match over every message received so far.
        /// </summary>
        protected bool Mensagem(string sTexto)
        {
            lock (lMensagens)
                return lMensagens.Exists(m => m.Contains(sTexto));
        }

        protected DataTable Ler(string sTexto, string sPedido)
        {
            DataTable dt = new DataTable();
            using (SqlConnection oCn = oBanco.Conectar(StandIn.Loja))
            {
                GenericCommand oCmd = new GenericCommand(sTexto, oCn);
                oCmd.Parameters.AddWithValue("@PEDIDO", sPedido);
                Exception oErro = null;
                // Errors come back through oErro instead of being thrown, so they are asserted
                // null here.
                new ADOSeven.GenericSql().GenericReadSql(ref dt, oCmd, "Tabela", ref oErro, true);
                Assert.Null(oErro);
            }
            return dt;
        }

        protected void Executa(string sTexto, params object[] aParametros)
        {
            using (SqlConnection oCn = oBanco.Conectar(StandIn.Loja))
            {
                GenericCommand oCmd = new GenericCommand(sTexto, oCn);
                // aParametros holds name/value pairs: even positions are names and odd positions
                // are values.
                for (int i = 0; i < aParametros.Length; i += 2)
                    oCmd.Parameters.AddWithValue((string)aParametros[i], aParametros[i + 1]);
                // The statement's text is the assertion message, so a failure shows which SQL went
                // wrong.
                Assert.True(new ADOSeven.GenericSql().GenericExecSqlNonQuery(oCmd, false, false, true, false), sTexto);
            }
        }

        /// <summary>
        /// A download's sale is matched to its quote by store, number and date; SqlItens uses the
        /// same key.
        /// </summary>
        protected const string SqlVenda = "SELECT C.NRO_ORCAMENTO, C.VLR_VENDA, C.IDE_PEDIDO, O.COD_CLIENTE, O.COD_ATENDENTE FROM TB_ECOMC C INNER JOIN TB_ORCAMENTOS O ON O.COD_LOJA = C.COD_LOJA AND O.NRO_ORCAMENTO = C.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = C.DTA_ORCAMENTO WHERE C.NRO_ECOMMERCE = @PEDIDO";
        protected const string SqlItens = "SELECT I.COD_PRODUTO, I.QTD_PEDIDO, I.VLR_LIQUIDO FROM TB_ITENS_ORCAMENTO I INNER JOIN TB_ECOMC C ON I.COD_LOJA = C.COD_LOJA AND I.NRO_ORCAMENTO = C.NRO_ORCAMENTO AND I.DTA_ORCAMENTO = C.DTA_ORCAMENTO WHERE C.NRO_ECOMMERCE = @PEDIDO ORDER BY I.COD_PRODUTO";

        public void Dispose()
        {
            // Cleared here in case Executar threw between setting and clearing it.
            eCommerce.bTerminar = false;
            try
            {
                // Kill throws InvalidOperationException when the shop has already exited, which is
                // ignored.
                oLoja.Kill();
                oLoja.WaitForExit(5000);
            }
            catch (InvalidOperationException)
            {
            }
            // Restored before the delete, because Windows will not remove a folder that is a
            // process's current directory.
            Environment.CurrentDirectory = sAnterior;
            try
            {
                // An IOException, such as from a file still held open, leaves the folder behind
                // rather than failing the test.
                Directory.Delete(sPasta, true);
            }
            catch (IOException)
            {
            }
        }
    }
}
