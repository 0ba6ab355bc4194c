using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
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
        readonly string sAnterior = Environment.CurrentDirectory;
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "ecommerce_" + Guid.NewGuid().ToString("N"));
        protected readonly string sPedidos;
        protected readonly int iPorta;
        readonly Process oLoja;
        protected readonly List<string> lMensagens = new List<string>();
        protected readonly eCommerce oeCommerce;
        readonly Publicas.enumeCommerce eCanal;

        protected Canal(StandIn oFixture, Publicas.enumeCommerce eCanal)
        {
            this.eCanal = eCanal;
            oBanco = oFixture;
            Assert.True(oBanco.Estruturar());
            sPedidos = Path.Combine(sPasta, "pedidos");
            Directory.CreateDirectory(sPedidos);
            Environment.CurrentDirectory = sPasta;
            string sDados = Path.Combine(sPasta, "Dados.cfg");
            foreach (string sSecao in new[] { "IXROVEL", "Online" })
                foreach (string[] aChave in new[] { new[] { "IP", "127.0.0.1," + oBanco.Porta }, new[] { "Porta", oBanco.Porta.ToString() }, new[] { "User", "sa" }, new[] { "Senha", "senha" }, new[] { "Banco", StandIn.Loja } })
                {
                    string sValor = Publicas.objAUX.Cript(aChave[1], 'X');
                    Publicas.objINI.VarIni(sSecao, aChave[0], ref sValor, sDados, "W");
                }
            string sLoja = "0001", sVerifica = "N";
            Publicas.objINI.VarIni("Contrato", "Loja", ref sLoja, sDados, "W");
            Publicas.objINI.VarIni("PING", "Verifica", ref sVerifica, Path.Combine(sPasta, "online.ini"), "W");
            ProPublicas.sUser = "ADMIN";
            ProPublicas.sCodLoja = "";
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " +
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " +
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = GETDATE(), IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001' " +
                    "DELETE FROM TB_ECOMMERCE_CONFIG WHERE COD_LOJA = '0001' " +
                    "INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES (@COD, @DSC, 'A', '0001', GETDATE())",
                    "@COD", Publicas.EnumDescription(eCanal), "@DSC", eCanal.ToString());

            iPorta = StandIn.PortaLivre();
            oLoja = StandIn.Iniciar("Loja", iPorta + " \"" + sPedidos + "\" " + Token);

            oeCommerce = new eCommerce { ConectarEm = Auxiliar.TipoConexao.Local };
            oeCommerce.DisplayMessage += (sTexto, bErro) => { lock (lMensagens) lMensagens.Add((bErro ? "ERRO " : "") + sTexto); };
        }

        /// <summary>The platform's settings as its settings screen writes them (sURL under the stand-in), and the store's active platforms read back.</summary>
        protected void Configurar(string sURL, Action<eCommerce.eCommerceAtivos> oAjuste)
        {
            Assert.True(oeCommerce.Ativo());
            int i = oeCommerce.DadosConfiguracao(eCanal, "R");
            Assert.True(i >= 0);
            oeCommerce.Ativos[i].URL = "http://127.0.0.1:" + iPorta + sURL;
            oAjuste(oeCommerce.Ativos[i]);
            oeCommerce.DadosConfiguracao(eCanal, "W");
            Assert.True(oeCommerce.Ativo());
        }

        /// <summary>Runs the worker ("D" downloads, as 077 starts it; "U" uploads) until bAte holds or a minute passes, then stops it as the services do.</summary>
        protected void Executar(string sIntegracao, Func<bool> bAte)
        {
            Thread oThread = new Thread(oeCommerce.Executar) { IsBackground = true };
            oThread.Start(sIntegracao);
            Stopwatch oTempo = Stopwatch.StartNew();
            while (!bAte() && oTempo.Elapsed < TimeSpan.FromSeconds(60))
                Thread.Sleep(500);
            eCommerce.bTerminar = true;
            Assert.True(oThread.Join(30000));
            eCommerce.bTerminar = false;
            Assert.Equal(eCommerce.ThreadStatus.TerminateZero, oeCommerce._tsStatus);
        }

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
                for (int i = 0; i < aParametros.Length; i += 2)
                    oCmd.Parameters.AddWithValue((string)aParametros[i], aParametros[i + 1]);
                Assert.True(new ADOSeven.GenericSql().GenericExecSqlNonQuery(oCmd, false, false, true, false), sTexto);
            }
        }

        protected const string SqlVenda = "SELECT C.NRO_ORCAMENTO, C.VLR_VENDA, C.IDE_PEDIDO, O.COD_CLIENTE, O.COD_ATENDENTE FROM TB_ECOMC C INNER JOIN TB_ORCAMENTOS O ON O.COD_LOJA = C.COD_LOJA AND O.NRO_ORCAMENTO = C.NRO_ORCAMENTO AND O.DTA_ORCAMENTO = C.DTA_ORCAMENTO WHERE C.NRO_ECOMMERCE = @PEDIDO";
        protected const string SqlItens = "SELECT I.COD_PRODUTO, I.QTD_PEDIDO, I.VLR_LIQUIDO FROM TB_ITENS_ORCAMENTO I INNER JOIN TB_ECOMC C ON I.COD_LOJA = C.COD_LOJA AND I.NRO_ORCAMENTO = C.NRO_ORCAMENTO AND I.DTA_ORCAMENTO = C.DTA_ORCAMENTO WHERE C.NRO_ECOMMERCE = @PEDIDO ORDER BY I.COD_PRODUTO";

        public void Dispose()
        {
            eCommerce.bTerminar = false;
            try
            {
                oLoja.Kill();
                oLoja.WaitForExit(5000);
            }
            catch (InvalidOperationException)
            {
            }
            Environment.CurrentDirectory = sAnterior;
            try
            {
                Directory.Delete(sPasta, true);
            }
            catch (IOException)
            {
            }
        }
    }
}
