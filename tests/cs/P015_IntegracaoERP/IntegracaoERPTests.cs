/*
 * Runs the program's partner ERP integration end to end against two databases from the shared
 * Hosts fixture: the store's (h.Sql, h.LerSql) and the partner's PostgreSQL (h.Pg, h.LerPg). Each
 * test seeds rows and starts a job on its own thread, either a single clsNexus task through Rodar
 * or the watching ThreadIntegracoes, and sometimes the menu task that starts both. It then reads
 * back the store tables, the partner's order table, the per-test INI file or the product control
 * file. The constructor clears the settings table before every test. Sales progress (the
 * processing day and the per-sale sent marks) lives in the INI file at sIni, which Dispose
 * deletes. Product change tracking lives in the TXT control file, which ProdutosNoParceiro
 * removes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Web.Script.Serialization;
using System.Windows.Forms;
using Auxiliares;
using clsIntegracoes.Forms;
using IntegracaoERP;
using IntegracaoERP.Conexao;
using Nexus;
using Xunit;

namespace Tests.P015
{
    /// <summary>
    /// The partner ERP integration as the program joins it: the settings screen behind the
    /// configuration link, the thread that watches the settings, and the partner's two jobs
    /// (products down from the partner's PostgreSQL, sales up to it), each run by its own worker.
    /// </summary>
    [Collection("P015")]
    public class IntegracaoERPTests : IDisposable
    {
        /// <summary>
        /// Fixture shared by the "P015" collection; xUnit does not run tests of one collection in
        /// parallel, so the shared tables and files are not raced.
        /// </summary>
        readonly Hosts h;
        /// <summary>
        /// A new INI path per test instance, so sent marks and the processing day of one test never
        /// reach another.
        /// </summary>
        readonly string sIni = Path.Combine(Path.GetTempPath(), "p015_" + Guid.NewGuid().ToString("N") + ".ini");
        /// <summary>
        /// clsNexus writes its snapshot of the products it sent here, relative to the working
        /// folder; Produtos_SendOnlyWhatChanged reads it back as JSON.
        /// </summary>
        static readonly string sControle = Path.Combine(Environment.CurrentDirectory, "TXT", "Nexus_Produtos.txt");

        /// <summary>
        /// xUnit builds a new instance for each test, so this setup runs before every test.
        /// </summary>
        public IntegracaoERPTests(Hosts oHosts)
        {
            h = oHosts;
            // true writes the complete settings file; Conectar_RefusesIncompleteSettings writes it
            // with false to leave out the store's contract.
            h.EscreverCfg(true);
            // Leaves no partner configured unless the test inserts its own settings.
            h.Sql("delete from tb_configuracao");
            Almevik.ProPublicas.sCodLoja = Hosts.Loja;
            // The user "1" set here is what the save stores as cod_usuario_sistema, checked at the
            // read-back of BDSENHA.
            Almevik.ProPublicas.sUser = "1";
        }

        public void Dispose() => File.Delete(sIni);

        /// <summary>
        /// Inserts one setting for the store with flg_tipo '1' and an empty terminal; the section
        /// names the partner, as in "Nexus_Integracao_ERP".
        /// </summary>
        void Configuracao(string sSecao, string sChave, string sValor) =>
            h.Sql("insert into tb_configuracao (cod_loja, dsc_secao, dsc_chave, flg_tipo, cod_terminal, dsc_valor) values (@l, @s, @c, '1', '', @v)",
                "@l", Hosts.Loja, "@s", sSecao, "@c", sChave, "@v", sValor);

        /// <summary>
        /// A fresh settings object for the Nexus partner on each call, both jobs on, 60000
        /// timeouts, pointed at the fixture's PostgreSQL.
        /// </summary>
        IntegracoesCadastradas Nexus() => new IntegracoesCadastradas
        { Descricao = "Nexus", Codigo = "Nexus", Ativo = "S", Produtos = "S", Vendas = "S", TimeOutProdutos = 60000, TimeOutVendas = 60000, oDadosBancoIntegracoes = h.DadosPg() };

        /// <summary>One pass of a partner job on its worker thread, as its task is started, then stopped; gives the task's log.</summary>
        List<string> Rodar(string sTarefa, IntegracoesCadastradas oDados)
        {
            // Filled on the worker thread, so every access below takes its lock.
            var lLog = new List<string>();
            var oFim = new ManualResetEventSlim();
            // The INI path passed here is where the worker keeps its sales day and sent marks.
            var oNexus = new clsNexus(new clsConexao(), oDados, sIni);
            oNexus.DisplayLogTarefa += (e, sTexto, s, f) => { lock (lLog) lLog.Add(sTexto); };
            // A message of kind "M" starting "Verificar em" is taken as the sign that one pass of
            // the task ended.
            oNexus.DisplayListViewMensagem += (c, i, s, sTexto) => { if (c == "M" && sTexto.StartsWith("Verificar em")) oFim.Set(); };
            // The start argument is "partner|task", here "Nexus|Produtos" or "Nexus|Vendas".
            new Thread(oNexus.THStart) { IsBackground = true }.Start("Nexus|" + sTarefa);
            // Fails the test if no pass ends within 60 seconds.
            Assert.True(oFim.Wait(60000));
            oNexus.AbortThread();
            // Returns a copy taken under the lock, so later events cannot change what the test
            // checks.
            lock (lLog) return lLog.ToList();
        }

        /// <summary>
        /// Searches nested controls too; an unknown name throws from the [0] index instead of
        /// clicking nothing.
        /// </summary>
        static void Clicar(Form f, string sBotao) => ((Button)f.Controls.Find(sBotao, true)[0]).PerformClick();

        // Job: the configuration link opens the screen with the stored settings, the keyboard on
        // its first box; F12 saves what was typed, the screen keeps the keyboard once the save's
        // notice closes, F9 closes, and the settings read back as typed.
        [Fact]
        public void ConfigurarIntegracaoERP_ShowsSavesAndReadsBackTheSettings()
        {
            // The stored value must show on the screen, and since the test never types into that
            // box it must read back as 7000.
            Configuracao("Nexus_Integracao_ERP", "TIMEOUTVENDAS", "7000");
            string sMostrado = null;
            Exception oErro = null;
            string sTeclado = null;
            // The screen needs its own message loop; this thread runs it and ends when the host
            // window closes.
            var th = new Thread(() =>
            {
                // Mono's WindowsFormsSynchronizationContext posts every continuation through one
                // control, made by the first thread that used it; this thread takes that role, as
                // the program's main thread has it.
                var oMarshal = new Control();
                oMarshal.CreateControl();
                // The null-conditional leaves things as they are on a runtime without that private
                // field.
                typeof(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic | BindingFlags.Static)?.SetValue(null, oMarshal);
                // Host window passed to ConfigurarIntegracaoERP, as the program passes its own
                // window.
                var wTela = new Form();
                // Ticks on the UI thread every 200 ms and steps a small state machine: iPasso 0
                // fills and saves, 1 waits and closes, 2 does nothing more.
                var oTimer = new System.Windows.Forms.Timer { Interval = 200 };
                int iPasso = 0, iEspera = 0;
                oTimer.Tick += (s, e) =>
                {
                    var f = Application.OpenForms.OfType<FormConfigIntegracoesERP>().FirstOrDefault();
                    // Before the settings screen is up and visible, a tick does nothing.
                    if (f == null || !f.Visible) return;
                    if (iPasso == 0)
                    {
                        // Read before typing, so it is the value the screen loaded from storage.
                        sMostrado = f.Controls.Find("tEdit_NX_TimeOutVendas", true)[0].Text;
                        // The password holds a quote and text shaped like a parameter name; it
                        // must read back unchanged.
                        foreach (var p in new Dictionary<string, string> { { "TextBox_NX_Produtos", "S" }, { "TextBox_NX_Vendas", "N" },
                            { "tEdit_NX_TimeOutProdutos", "5000" }, { "TextBox_NX_BDHost", "127.0.0.1" }, { "TextBox_NX_BDPorta", "5432" },
                            { "TextBox_NX_BDBanco", "erp_loja" }, { "TextBox_NX_BDSchema", "sysemp" }, { "TextBox_NX_BDUsuario", "kuiper" }, { "TextBox_NX_BDSenha", "it's @dscvalor" } })
                            f.Controls.Find(p.Key, true)[0].Text = p.Value;
                        Clicar(f, "F12Button");
                        iPasso = 1;
                    }
                    else if (iPasso == 1 && Application.OpenForms.Count == 2 && (int)h.LerSql("select count(*) from tb_configuracao").Rows[0][0] == 13 && ++iEspera > 2)
                    {
                        // Null when the screen does not hold focus, which makes the keyboard
                        // assertion fail.
                        sTeclado = f.ContainsFocus ? f.ActiveControl.Name : null;
                        Clicar(f, "F9Button");
                        iPasso = 2;
                    }
                };
                // Runs once the host is on screen; whether the call ends or throws, the timer
                // stops and the host closes, which ends Application.Run.
                wTela.Shown += async (s, e) =>
                {
                    oTimer.Start();
                    try { await new IntegracaoERP.Configuracao.Configuracao().ConfigurarIntegracaoERP(wTela, Auxiliar.TipoConexao.Remota); }
                    catch (Exception ex) { oErro = ex; }
                    oTimer.Stop();
                    wTela.Close();
                };
                Application.Run(wTela);
            });
            th.IsBackground = true;
            // WinForms needs a single-threaded apartment for its windows and message loop.
            th.SetApartmentState(ApartmentState.STA);
            th.Start();
            // Bounds the whole screen run at 90 seconds.
            Assert.True(th.Join(90000));
            Assert.Null(oErro);
            Assert.Equal("7000", sMostrado);
            Assert.Equal("TextBox_NX_Produtos", sTeclado);

            // The saved row must carry the partner's section, flg_tipo 1 and the user set in the
            // constructor.
            var dt = h.LerSql("select dsc_secao, flg_tipo, cod_usuario_sistema from tb_configuracao where dsc_chave = 'BDSENHA'");
            Assert.Equal("Nexus_Integracao_ERP|1|1", string.Join("|", dt.Rows[0].ItemArray));
            var oConexao = new clsConexao();
            Assert.True(oConexao.Conectar(Auxiliar.TipoConexao.Remota));
            // Single also proves the save wrote one partner, not one per row.
            var oLido = Assert.Single(oConexao.GetIntegracoesERP());
            oConexao.DesConectar();
            // 5000 and N were typed, while 7000 is the stored timeout the screen kept.
            Assert.Equal("Nexus|Nexus|S|S|N|5000|7000", string.Join("|", oLido.Descricao, oLido.Codigo, oLido.Ativo, oLido.Produtos, oLido.Vendas, oLido.TimeOutProdutos, oLido.TimeOutVendas));
            var b = oLido.oDadosBancoIntegracoes;
            Assert.Equal("127.0.0.1|5432|erp_loja|sysemp|kuiper|it's @dscvalor", string.Join("|", b.sHost, b.sPorta, b.sBanco, b.sSchema, b.sUsuario, b.sSenha));
        }

        // Job: the watching thread reads the partners' settings on each pass and hands them to its
        // listeners; sections of partners the program does not know are left out.
        [Fact]
        public void ThreadIntegracoes_HandsOnTheConfiguredPartners()
        {
            Configuracao("Nexus_Integracao_ERP", "ATIVO", "S");
            Configuracao("Nexus_Integracao_ERP", "BDHOST", "127.0.0.1");
            Configuracao("Nexus_Integracao_ERP", "TIMEOUTPRODUTOS", "9000");
            // A section for a partner the program does not know; it must not appear in the list
            // handed on.
            Configuracao("Outro_Integracao_ERP", "ATIVO", "S");
            var oThread = new ThreadIntegracoes();
            IList<IntegracoesCadastradas> oAtivas = null;
            var oPassou = new ManualResetEventSlim();
            // Set on the first pass; later passes may overwrite the list before the thread is
            // stopped.
            oThread.ThreadAtivas += l => { oAtivas = l; oPassou.Set(); };
            new Thread(oThread.THStart) { IsBackground = true }.Start(null);
            Assert.True(oPassou.Wait(30000));
            oThread.AbortThread();

            // Only Nexus; the "Outro" section is dropped.
            var oNexus = Assert.Single(oAtivas);
            // The three stored keys arrive in their fields.
            Assert.Equal("Nexus|S|9000|127.0.0.1", string.Join("|", oNexus.Descricao, oNexus.Ativo, oNexus.TimeOutProdutos, oNexus.oDadosBancoIntegracoes.sHost));
        }

        // A settings file without the store's contract, or no file at all, stops the connection
        // with its own message; the watching thread reports it and keeps going.
        [Fact]
        public void Conectar_RefusesIncompleteSettings()
        {
            // The finally rewrites the full settings file, so later tests can connect again.
            try
            {
                h.EscreverCfg(false);
                var oThread = new ThreadIntegracoes();
                var lStatus = new List<string>();
                var oErro = new ManualResetEventSlim();
                // Collected under a lock since the status is raised on the worker; the wait ends
                // at the message about the contract.
                oThread.DisplayStatus += (sTexto, b) => { lock (lStatus) lStatus.Add(sTexto); if (sTexto.StartsWith("Contrato")) oErro.Set(); };
                new Thread(oThread.THStart) { IsBackground = true }.Start(null);
                Assert.True(oErro.Wait(30000));
                oThread.AbortThread();
                // The start message must come first, then the contract message, in that order.
                Assert.Equal(new[] { "Thread Principal Iniciada !", "Contrato da Loja não Configurado !" }, lStatus.Take(2));

                // With no settings file, Conectar throws an Exception with this message instead of
                // returning false.
                File.Delete(h.sCfg);
                Assert.Equal("Banco de Dados não Configurado !", Assert.Throws<Exception>(() => new clsConexao().Conectar(Auxiliar.TipoConexao.Remota)).Message);
            }
            finally { h.EscreverCfg(true); }
        }

        /// <summary>
        /// Seeds the partner with three products and one lot, clears the store's product tables,
        /// and removes the control file, so no snapshot from an earlier run keeps a product from
        /// being sent.
        /// </summary>
        void ProdutosNoParceiro()
        {
            h.Pg("truncate sysemp.welsarel_1_produtos, sysemp.welsarel_2_lotes;"
                + " insert into sysemp.welsarel_1_produtos (id, produto_descricao, produto_codbarra, produto_codfabricante, produto_codauxiliar, produto_descrreduzida,"
                + " produto_marca, produto_grupo, produto_subgrupo, produto_categoria, produto_pesomedidas, produto_unidade, produto_qtde_caixa, custo, preco_venda, estoque, inativo) values"
                + " (1, 'Dipirona Sódica 500mg comprimidos caixa com vinte', '7891000000017', '', 'DIP500', 'Dipirona 500mg', 'EMS', 'Analgésicos', 'Comprimidos', 'Medicamentos', 'CX', 'CAIXA', 0, 10, 15, 7, 'F'),"
                + " (2, 'Clonazepam 2mg', '7891000000024', '', '', '', 'Roche', 'Ansiolíticos', 'Comprimidos', 'Psicotropicos', 'CX', 'CAIXA', 30, 0, 30, 3, 'T'),"
                + " (3, 'Código longo', '123456789012345', '', '', 'Longo', '', '', '', '', 'UN', 'UNIDADE', 1, 1, 2, 1, 'F');"
                + " insert into sysemp.welsarel_2_lotes (id_produto, estoque, lote, vencimento) values (1, 5, 'L01', '2025-01-31')");
            foreach (var t in new[] { "tb_produto_basico", "tb_produto_estoque", "tb_lote", "tb_codigo_alternativo", "tb_linha_produto", "tb_atributo_1", "tb_atributo_2", "tb_unidade" })
                h.Sql("delete from " + t);
            if (File.Exists(sControle)) File.Delete(sControle);
        }

        /// <summary>
        /// Reads one product with its stock row for this store as a "|"-joined string. Decimals use
        /// up to four places in invariant culture, so 15.0000 gives "15"; a product without a stock
        /// row for the store gives "".
        /// </summary>
        string Produto(string sEan) => string.Join("|", h.LerSql(
            "select b.dsc_produto, b.dsc_tecnico, l.dsc_linha_produto, a1.dsc_atributo_1, a2.dsc_atributo_2, u.dsc_unidade, e.valor_compra, e.valor_venda, e.per_margem,"
            + " e.qta_estoque, e.qta_embalagem, e.status_produto, e.flag_controle from tb_produto_basico b"
            + " join tb_produto_estoque e on e.cod_produto = b.cod_produto and e.cod_loja = @l"
            + " left join tb_linha_produto l on l.cod_linha_produto = b.cod_linha_produto left join tb_atributo_1 a1 on a1.cod_atributo_1 = b.cod_atributo_1"
            + " left join tb_atributo_2 a2 on a2.cod_atributo_2 = b.cod_atributo_2 left join tb_unidade u on u.cod_unidade = b.cod_unidade where b.cod_produto = @p",
            "@l", Hosts.Loja, "@p", sEan).Rows.Cast<DataRow>().SelectMany(r => r.ItemArray).Select(o => o is decimal d ? d.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture) : o.ToString()));

        // Job: products, their lines, attributes, units, lots and alternative codes come down from
        // the partner's database into the store's.
        [Fact]
        public void Produtos_ComeDownFromThePartner()
        {
            ProdutosNoParceiro();
            var lLog = Rodar("Produtos", Nexus());

            // Dipirona: the short description uppercased without accents, the full name as
            // technical description, cost 10, price 15, margin 50 (equal to (15 − 10) / 10 × 100),
            // stock 7, package 1 where the partner had 0, status A for inativo 'F'.
            Assert.Equal("DIPIRONA 500MG|DIPIRONA SODICA 500MG COMPRIMIDOS CAIXA COM VINTE|Medicamentos|Analgesicos|Comprimidos|CAIXA|10|15|50|7|1|A|N", Produto("7891000000017"));
            // Clonazepam: no short description, so both descriptions come from the full name; zero
            // cost gives margin 0; package 30; inativo 'T' gives status E and flag_controle S.
            Assert.Equal("CLONAZEPAM 2MG|CLONAZEPAM 2MG|Psicotropicos|Ansioliticos|Comprimidos|CAIXA|0|30|0|3|30|E|S", Produto("7891000000024"));
            // The partner's lot arrives with status A and quantity 5; the expected manufacture
            // date is exactly one year before the expiry 2025-01-31.
            Assert.Equal("L01|A|5|2025-01-31|2024-01-31", string.Join("|", h.LerSql("select nro_lote, status_lote, qta_lote, convert(varchar(10), dta_vencimento, 120),"
                + " convert(varchar(10), dta_fabricacao, 120) from tb_lote where cod_produto = '7891000000017' and cod_loja = @l", "@l", Hosts.Loja).Rows[0].ItemArray
                .Select(o => o is decimal d ? d.ToString("0.###", System.Globalization.CultureInfo.InvariantCulture) : o.ToString())));
            // The partner's produto_codauxiliar becomes an alternative code of the product.
            Assert.Equal("7891000000017", h.LerSql("select cod_produto from tb_codigo_alternativo where cod_alternativo = 'DIP500'").Rows[0][0]);
            // The 15-digit code is skipped, and the log gives the reason.
            Assert.Empty(h.LerSql("select 1 from tb_produto_basico where cod_produto = '123456789012345'").Rows);
            Assert.Contains("EAN 123456789012345, Maior que 14 Caracteres", lLog);
        }

        // Products whose data did not change since the last download are not sent again; a
        // changed price sends the product again.
        [Fact]
        public void Produtos_SendOnlyWhatChanged()
        {
            ProdutosNoParceiro();
            Rodar("Produtos", Nexus());
            // The snapshot lists only the two products that were stored, not the skipped 15-digit
            // one.
            var oTxt = new JavaScriptSerializer().Deserialize<TXTProdutos>(File.ReadAllText(sControle));
            Assert.Equal(new[] { "7891000000017", "7891000000024" }, oTxt.Produtos.Select(p => p.EAN).OrderBy(s => s));

            // Removing the stored products makes any resend visible.
            h.Sql("delete from tb_produto_basico");
            Rodar("Produtos", Nexus());
            // Nothing changed at the partner, so nothing is sent again.
            Assert.Empty(h.LerSql("select 1 from tb_produto_basico").Rows);

            h.Pg("update sysemp.welsarel_1_produtos set preco_venda = 20 where id = 1");
            Rodar("Produtos", Nexus());
            // Single: only the product whose price changed comes back.
            Assert.Equal("DIPIRONA 500MG", h.LerSql("select dsc_produto from tb_produto_basico").Rows.Cast<DataRow>().Single()[0]);
            Assert.Equal(20m, h.LerSql("select valor_venda from tb_produto_estoque where cod_produto = '7891000000017'").Rows[0][0]);

            // A changed package quantity sends the product again too.
            h.Pg("update sysemp.welsarel_1_produtos set produto_qtde_caixa = 12 where id = 1");
            Rodar("Produtos", Nexus());
            // The new package quantity reaches qta_embalagem.
            Assert.Equal(12m, h.LerSql("select qta_embalagem from tb_produto_estoque where cod_produto = '7891000000017'").Rows[0][0]);
        }

        // With the partner's database out of reach the job stops before the store is touched.
        [Fact]
        public void Produtos_PartnerOutOfReach_LeavesTheStoreAlone()
        {
            ProdutosNoParceiro();
            var oDados = Nexus();
            // Port 1 leaves the partner's database out of reach.
            oDados.oDadosBancoIntegracoes.sPorta = "1";
            var lLog = Rodar("Produtos", oDados);
            // The connection failure is logged with the "ConectarNexus: " prefix.
            Assert.Contains(lLog, s => s.StartsWith("ConectarNexus: "));
            Assert.Empty(h.LerSql("select 1 from tb_produto_basico").Rows);
        }

        /// <summary>
        /// The sale time behind the expected names. Order ids are the sale number, then
        /// yyyyMMddHHmmss, then one digit (0 for sale 000123, 1 for the cancelled 000124); INI keys
        /// are number_HHmmss_status under a section named by the day.
        /// </summary>
        static readonly DateTime dVenda = new DateTime(2024, 3, 10, 10, 20, 30);

        /// <summary>
        /// Empties the store's sales data and the partner's orders, then writes the store with its
        /// processing day (dta_faturamento) and the address the generic buyer takes.
        /// </summary>
        void Loja(DateTime dFaturamento)
        {
            foreach (var t in new[] { "tb_empresas", "tb_vendas", "tb_itens_movimentacao", "tb_pagamentos" }) h.Sql("delete from " + t);
            h.Pg("truncate sysemp.plataforma_pedidos");
            h.Sql("insert into tb_empresas (cod_loja, dsc_loja, dsc_razao_social, dta_faturamento, dsc_endereco, nro_imovel, dsc_bairro, nro_cep, dsc_municipio, uf, nro_ddd, nro_telefone)"
                + " values (@l, 'LOJA', 'LOJA LTDA', @d, 'RUA A', '10', 'CENTRO', '01001000', 'SAO PAULO', 'SP', '11', '33334444')", "@l", Hosts.Loja, "@d", dFaturamento);
            // Inserted only when missing, since earlier runs may have left payment method 1.
            h.Sql("if not exists (select 1 from tb_meios_pagto where cod_meio_pagto = 1) insert into tb_meios_pagto (cod_meio_pagto, dsc_meio_pagto) values (1, 'DINHEIRO')");
        }

        /// <summary>
        /// A sale with COO 456, total 25.5 and one cash payment; bItens false leaves it without
        /// items.
        /// </summary>
        void Venda(string sNro, DateTime dData, string sStatus, bool bItens)
        {
            h.Sql("insert into tb_vendas (nro_venda, dta_hra_venda, cod_loja, sts_venda, coo, vlr_venda) values (@n, @d, @l, @s, 456, 25.5)",
                "@n", sNro, "@d", dData, "@l", Hosts.Loja, "@s", sStatus);
            h.Sql("insert into tb_pagamentos (nro_pagamento, cod_loja, dta_hra_movimentacao, ide_seqfis, cod_meio_pagamento, vlr_pagamento, qtd_parcelas) values (@n, @l, @d, 1, 1, 25.5, 1)",
                "@n", sNro, "@d", dData, "@l", Hosts.Loja);
            if (bItens) Itens(sNro, dData);
        }

        /// <summary>
        /// One item: 2 units at 12.75 with a 0.5 discount, net 25.5, matching the sale total.
        /// </summary>
        void Itens(string sNro, DateTime dData) =>
            h.Sql("insert into tb_itens_movimentacao (cod_loja, cod_produto, nro_movimentacao, flg_movimentacao, dta_movimentacao, ide_seqfis, dsc_produto, vlr_item, vlr_liquido, qtd_pedido, vlr_desc_1)"
                + " values (@l, '7891000000017', @n, 'V', @d, 1, 'DIPIRONA 500MG', 12.75, 25.5, 2, 0.5)", "@n", sNro, "@d", dData, "@l", Hosts.Loja);

        /// <summary>
        /// Reads the partner's one order row for the given id, checks its platform fields, and
        /// returns its JSON dados with the row's inclusion time added under "_inclusao".
        /// </summary>
        Dictionary<string, object> Pedido(string sPedido)
        {
            var dt = h.LerPg("select dados, data_inclusao, status, integracao_id, plataforma_id, plataforma_nome, chavenfe from sysemp.plataforma_pedidos where pedido_id = '" + sPedido + "'");
            var r = Assert.Single(dt.Rows.Cast<DataRow>());
            // chavenfe is expected empty; string.Join writes a database null as "".
            Assert.Equal("4|KUIPER|1|", string.Join("|", r["plataforma_id"], r["plataforma_nome"], r["integracao_id"], r["chavenfe"]));
            var d = new JavaScriptSerializer().Deserialize<Dictionary<string, object>>((string)r["dados"]);
            d["_inclusao"] = r["data_inclusao"];
            return d;
        }

        // Job: a sale of the processing day goes up to the partner as an order, with its items,
        // payments and a generic buyer at the store's address, and is marked sent.
        [Fact]
        public void Vendas_GoUpAsOrders()
        {
            // The processing day is the sale's own day.
            Loja(dVenda.Date);
            Venda("000123", dVenda, "Q", true);
            Rodar("Vendas", Nexus());

            var d = Pedido("000123202403101020300");
            Assert.Equal(dVenda, d["_inclusao"]);
            // Status Q goes up as FATURADO.
            Assert.Equal("FATURADO|2024-03-10 10:20:30|25.5", string.Join("|", d["status"], d["data_pedido"], Convert.ToString(d["total_pedido"], System.Globalization.CultureInfo.InvariantCulture)));
            var p = (Dictionary<string, object>)((System.Collections.ArrayList)d["produtos"]).Cast<object>().Single();
            Assert.Equal("1|7891000000017|DIPIRONA 500MG|2|0.5|12.75|25.5", string.Join("|", p["sequencia"], p["sku"], p["descricao"], p["qtde"],
                Convert.ToDecimal(p["desconto"]), Convert.ToDecimal(p["valor_unitario"]), Convert.ToDecimal(p["valor_total"])).Replace(",", "."));
            var g = (Dictionary<string, object>)((System.Collections.ArrayList)d["pagamentos"]).Cast<object>().Single();
            Assert.Equal("2024-03-10T10:20:30|DINHEIRO|25.5|1|1", string.Join("|", g["data"], g["forma"], Convert.ToDecimal(g["valor"]), g["identificacao"], g["parcelas"]).Replace(",", "."));
            var c = (Dictionary<string, object>)d["comprador"];
            // The document and name are fixed; the address comes from tb_empresas, and the phone
            // joins DDD and number, 11 and 33334444.
            Assert.Equal("47393561042|CONSUMIDOR|RUA A|10|CENTRO|01001000|SAO PAULO|SP|1133334444", string.Join("|", c["documento"], c["nome"], c["endereco"], c["numero"], c["bairro"], c["cep"], c["cidade"], c["uf"], c["fone"]));
            var en = (Dictionary<string, object>)d["entrega"];
            Assert.Equal("BALCAO|LOJA AURORA", en["nome"] + "|" + en["forma_envio"]);
            var fa = (Dictionary<string, object>)((System.Collections.ArrayList)d["faturamento"]).Cast<object>().Single();
            // nf carries the sale's COO 456; series and key stay empty.
            Assert.Equal("456||", fa["nf"] + "|" + fa["serie"] + "|" + fa["chave"]);

            string sEnviada = "";
            new ClassINI().VarIni("Nexus_Vendas_20240310", "000123_102030_Q", ref sEnviada, sIni);
            // The sale is marked "S" (sent) in the INI under the day's section and its
            // number_HHmmss_status key.
            Assert.Equal("S", sEnviada);
        }

        // Job: the menu's background task (DadosGerais) runs the watching thread, which starts the
        // saved active partner's workers, one a job, with its settings: the partner's product comes
        // down and the store's sale goes up; with the settings gone, the workers end.
        [Fact]
        public void DadosGerais_RunsTheSavedPartnersWorkers()
        {
            ProdutosNoParceiro();
            Loja(dVenda.Date);
            Venda("000123", dVenda, "Q", true);
            // Removed so the run starts without that file in the TXT folder.
            File.Delete(Path.Combine(Environment.CurrentDirectory, "TXT", "IntegracaoERP.ini"));
            var b = h.DadosPg();
            // All settings of the active partner, with the database fields taken from the fixture.
            foreach (var p in new Dictionary<string, string> { { "ATIVO", "S" }, { "PRODUTOS", "S" }, { "VENDAS", "S" }, { "TIMEOUTPRODUTOS", "60000" },
                { "TIMEOUTVENDAS", "60000" }, { "BDHOST", b.sHost }, { "BDPORTA", b.sPorta }, { "BDBANCO", b.sBanco }, { "BDSCHEMA", b.sSchema },
                { "BDUSUARIO", b.sUsuario }, { "BDSENHA", b.sSenha } })
                Configuracao("Nexus_Integracao_ERP", p.Key, p.Value);
            var oApi = new ClassAPIFuncoes();
            // The private map of running workers, read through reflection to see when they end.
            var oTarefas = (System.Collections.IDictionary)typeof(ClassAPIFuncoes).GetField("oTarefas", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(oApi);
            var th = new Thread(() => oApi.DadosGerais(0)) { IsBackground = true };
            th.Start();
            // Polls up to 120 times at 500 ms, about a minute, and reports the last check.
            Func<Func<bool>, bool> Esperar = f => { for (int i = 0; i < 120 && !f(); i++) Thread.Sleep(500); return f(); };
            try
            {
                // Done only when the order went up and the product came down.
                Assert.True(Esperar(() => h.LerPg("select 1 from sysemp.plataforma_pedidos").Rows.Count == 1
                    && h.LerSql("select 1 from tb_produto_estoque where cod_produto = '7891000000017'").Rows.Count == 1));
                Assert.Equal("FATURADO", Pedido("000123202403101020300")["status"]);
                Assert.StartsWith("DIPIRONA 500MG|", Produto("7891000000017"));
            }
            finally
            {
                // Removing the settings is what makes the watching thread end the workers; the
                // wait below needs the map to empty.
                h.Sql("delete from tb_configuracao");
                Assert.True(Esperar(() => oTarefas.Count == 0));
                // Thread.Abort ends the menu task, whose loop does not return by itself.
                th.Abort();
            }
        }

        // A worker stopped while a day's sales go up leaves the day where it is; the sales it had
        // not tried yet go up on its next run, and only then does the day move on.
        [Fact]
        public void Vendas_StoppedMidDay_DayWaitsForTheRest()
        {
            // The store's processing day is the 11th, so the 10th is a day behind.
            Loja(dVenda.Date.AddDays(1));
            Venda("000123", dVenda, "Q", true);
            Venda("000124", dVenda.AddHours(1), "Q", true);
            var oIni = new ClassINI();
            string sData = "20240310";
            // "W" writes the key, starting the job on the 10th.
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni, "W");

            var oFim = new ManualResetEventSlim();
            var oNexus = new clsNexus(new clsConexao(), Nexus(), sIni);
            // Private status field, read to know the suspension was taken.
            var oStatus = typeof(clsNexus).GetField("enumStatus", BindingFlags.NonPublic | BindingFlags.Instance);
            oNexus.DisplayLogTarefa += (e, sTexto, s, f) =>
            {
                // The worker is suspended (the partner made inactive) as the second sale is about to go up.
                if (sTexto != "000124") return;
                new Thread(() => oNexus.SuspendThread(false)) { IsBackground = true }.Start();
                // Holds the worker inside its own log event until the status reads "Suspending",
                // up to 30 seconds, so the stop lands before 000124 goes up.
                SpinWait.SpinUntil(() => oStatus.GetValue(oNexus).ToString() == "Suspending", 30000);
            };
            oNexus.DisplayListViewMensagem += (c, i, s, sTexto) => { if (c == "M" && sTexto.StartsWith("Verificar em")) oFim.Set(); };
            new Thread(oNexus.THStart) { IsBackground = true }.Start("Nexus|Vendas");
            Assert.True(oFim.Wait(60000));
            oNexus.AbortThread();

            sData = "";
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni);
            // The day stays on the 10th, with only the first sale sent.
            Assert.Equal("20240310", sData);
            Assert.Equal(1, h.LerPg("select 1 from sysemp.plataforma_pedidos").Rows.Count);

            Rodar("Vendas", Nexus());
            sData = "";
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni);
            // The second run sends 000124, and only then does the day move on to the 11th.
            Assert.Equal("20240311", sData);
            Assert.Equal(2, h.LerPg("select 1 from sysemp.plataforma_pedidos").Rows.Count);
        }

        // The processing day moves on only when every sale of it was sent; a sale without items
        // waits, a cancelled sale goes up as its own order, and sending again updates the order.
        [Fact]
        public void Vendas_DayMovesOnOnlyWhenAllSent()
        {
            Loja(dVenda.Date.AddDays(1));
            Venda("000123", dVenda, "Q", true);
            // A cancelled sale without items cannot be sent yet.
            Venda("000124", dVenda.AddHours(1), "C", false);
            var oIni = new ClassINI();
            string sData = "20240310", sFalta = "";
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni, "W");
            Rodar("Vendas", Nexus());

            sData = "";
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni);
            oIni.VarIni("Nexus_Vendas_20240310", "000124_112030_C", ref sFalta, sIni);
            // Sale 000124 is marked "N" (not sent), so the day stays on the 10th.
            Assert.Equal("20240310|N", sData + "|" + sFalta);
            Assert.Equal(1, h.LerPg("select 1 from sysemp.plataforma_pedidos").Rows.Count);

            // With items the cancelled sale can go up on the next run.
            Itens("000124", dVenda.AddHours(1));
            // Overwrites the existing order's status so a resend is visible.
            h.Pg("update sysemp.plataforma_pedidos set status = 'X'");
            // Removing 000123's sent mark makes the next run send it again.
            oIni.DelChave("Nexus_Vendas_20240310", "000123_102030_Q", sIni);
            Rodar("Vendas", Nexus());

            Assert.Equal("CANCELADO", Pedido("000124202403101120301")["status"]);
            // Single shows the resend updated the existing order instead of adding a row.
            Assert.Equal("FATURADO", h.LerPg("select status from sysemp.plataforma_pedidos where pedido_id = '000123202403101020300'").Rows.Cast<DataRow>().Single()[0]);
            sData = ""; sFalta = "";
            oIni.VarIni("Nexus_Vendas_Geral", "Data", ref sData, sIni);
            oIni.VarIni("Nexus_Vendas_20240310", "000124_112030_C", ref sFalta, sIni);
            // Both sales sent, the day moves to the 11th and 000124's key reads back empty.
            Assert.Equal("20240311|", sData + "|" + sFalta);
        }
    }
}
