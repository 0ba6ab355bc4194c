using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Almevik;
using Auxiliares;
using clsTEF;
using Tests.P021Banco;
using Xunit;

namespace Tests.P018
{
    /// <summary>
    /// Card payment as the checkout (004 FormPagamentoPix) and the administration (001) call it:
    /// clsTEF picks the store's active TEF from TB_TEF, reads its folders from the settings that 060
    /// FormConfigTEF writes, and exchanges files with the TEF client stand-in (stubs/TefCliente);
    /// PIX goes to the PIX API stand-in (stubs/PixApi) at the URL from the same settings.
    /// </summary>
    public class TefTests : IClassFixture<StandIn>, IDisposable
    {
        /// <summary>
        /// Terminal number passed to every clsTEF call.
        /// </summary>
        const string Terminal = "001";
        readonly StandIn oBanco;
        /// <summary>
        /// Read before the constructor switches the working directory; Dispose restores it.
        /// </summary>
        readonly string sAnterior = Environment.CurrentDirectory;
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "tef_" + Guid.NewGuid().ToString("N"));
        readonly string sReq, sResp;
        /// <summary>
        /// Texts of the result windows that Tela closed, in the order they appeared.
        /// </summary>
        readonly List<string> lMostradas = new List<string>();
        /// <summary>
        /// Set only when Pix starts the API process; Dispose kills it if it is present.
        /// </summary>
        Process oPix;

        public TefTests(StandIn oFixture)
        {
            oBanco = oFixture;
            // Estruturar must succeed before anything else touches the database.
            Assert.True(oBanco.Estruturar());
            sReq = Path.Combine(sPasta, "req");
            sResp = Path.Combine(sPasta, "resp");
            Directory.CreateDirectory(sPasta);
            // The working directory becomes the temporary folder where Dados.cfg and online.ini
            // are written below.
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
            ProPublicas.sCodLoja = "0001";
            // The setup can run again safely. It inserts store 0001 only when missing, resets its
            // CNPJ, name and phone, and deletes every TEF row for the store and every "TEF %"
            // settings section, so each test starts with no TEF.
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " +
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " +
                    "UPDATE TB_EMPRESAS SET NRO_CNPJ = '12345678000195', DSC_RAZAO_SOCIAL = 'FARMACIA CENTRO LTDA', NRO_TELEFONE = '33334444' WHERE COD_LOJA = '0001' " +
                    "DELETE FROM TB_TEF WHERE COD_LOJA = '0001' " +
                    "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO LIKE 'TEF %'");
            // The company row is read back into Publicas.drEmpresa; ContaPixCadastradaNaAPI later
            // finds its CNPJ as taxId.
            using (SqlConnection oCn = oBanco.Conectar(StandIn.Loja))
            using (var oDa = new SqlDataAdapter("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = '0001'", oCn))
            {
                var dt = new DataTable();
                oDa.Fill(dt);
                Publicas.drEmpresa = dt.Rows[0];
            }
        }

        void Executa(string sSql, params object[] aParametros)
        {
            using (SqlConnection oCn = oBanco.Conectar(StandIn.Loja))
            using (var oCmd = new SqlCommand(sSql, oCn))
            {
                for (int i = 0; i < aParametros.Length; i += 2) oCmd.Parameters.AddWithValue((string)aParametros[i], aParametros[i + 1]);
                oCmd.ExecuteNonQuery();
            }
        }

        /// <summary>The store's one active TEF, and its settings as 060 FormConfigTEF writes them (type 2, no terminal, web database).</summary>
        void Tef(string sCodigo, string sNome, params string[] aChaves)
        {
            // Status 'A' marks this as the active TEF; the constructor has already removed any
            // other row for the store.
            Executa("INSERT INTO TB_TEF (COD_LOJA, COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, DTA_ULT_ALTERACAO) VALUES ('0001', @COD, @DSC, 'A', 'REDE TESTE', GETDATE())",
                "@COD", sCodigo, "@DSC", sNome);
            // aChaves alternates key and value. Each pair is written through
            // ProPublicas.Configuracao into section "TEF " + sNome, the pattern the constructor
            // clears.
            for (int i = 0; i < aChaves.Length; i += 2)
            {
                string sValor = aChaves[i + 1];
                ProPublicas.Configuracao(null, "TEF " + sNome, aChaves[i], ref sValor, (ProPublicas.ConfiguracaoEnum)2, "", ProPublicas.sCodLoja, (Auxiliar.TipoConexao)1, "W");
            }
        }

        /// <summary>
        /// Sets up TEF code "D" named DIAL: request and reply folders ending in a separator,
        /// exchange file intpos.001 and TIMER 10.
        /// </summary>
        void Dial() => Tef("D", "DIAL", "REQ", sReq + Path.DirectorySeparatorChar, "RESP", sResp + Path.DirectorySeparatorChar, "ARQUIVO", "intpos.001", "TIMER", "10");

        /// <summary>
        /// Runs a clsTEF call on a window thread in pt-BR, as at the checkout. The result window
        /// (wfrmMsgRetorno) is read and closed; the pick list of PIX operations takes its first row.
        /// </summary>
        T Tela<T>(Func<T> chamada)
        {
            T oRetorno = default(T);
            Exception oErro = null;
            // WinForms windows need an STA thread. The WinForms Timer ticks on this thread's
            // message loop, so it fires while a window opened by the call is pumping messages.
            var th = new Thread(() =>
            {
                Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("pt-BR");
                using (var oTimer = new System.Windows.Forms.Timer { Interval = 200 })
                {
                    oTimer.Tick += (s, e) =>
                    {
                        // ToList takes a snapshot, because closing a form changes
                        // Application.OpenForms during the loop.
                        foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList())
                            if (f is wfrmMsgRetorno.frmMsgDisplay)
                            {
                                lMostradas.Add(f.Controls.Find("rtbMsg", true)[0].Text.Trim());
                                f.Close();
                            }
                            else if (f is FormSelecionar)
                                f.GetType().GetMethod("Sair", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { false });
                    };
                    oTimer.Start();
                    try { oRetorno = chamada(); }
                    catch (Exception ex) { oErro = ex; }
                }
            });
            // A background thread cannot keep the test process alive if the call never returns and
            // the 120-second Join fails.
            th.IsBackground = true;
            th.SetApartmentState(ApartmentState.STA);
            th.Start();
            Assert.True(th.Join(120000));
            // An exception thrown by the call is kept and reported here instead of being lost on
            // the other thread.
            Assert.Null(oErro);
            return oRetorno;
        }

        /// <summary>
        /// Sells dValor with dFalta still to receive, tied to fiscal document 123456.
        /// </summary>
        clsRetornoComprovante Vender(double dValor, double dFalta) =>
            Tela(() => new clsTEF.clsTEF(null).TEF_VenderCartao(Terminal, new clsVenderCartao { _dVlrTrn = dValor, _dVlrAReceber = dFalta, _sDocFiscVinc = "123456" }));

        [Fact]
        public void VendaAprovadaPeloClienteTEFEConfirmada()
        {
            Dial();
            using (var oCliente = new TefCliente.Cliente(sReq, sResp, 10000))
            {
                clsRetornoComprovante oRet = Vender(50, 0);
                Assert.Equal(clsRetornoComprovante.CdOk, oRet._Resultado);
                Assert.Equal("D", oRet._CdTef);
                Assert.Equal(50, oRet._dVlrTrn);
                Assert.Equal("000001", oRet._NSU);
                Assert.Equal("TRANSACAO APROVADA", oRet._MsgTEFRet);
                Assert.Contains("NSU 000001", oRet._lsImprimir);
                // Awaiting confirmation, the reply is kept as a pending file beside its receipt.
                Assert.True(oRet._RequerConfirmacao);
                // The prefixes pend_00_ and cpv_00_ hold the pending reply and its receipt under
                // the exchange file's name.
                Assert.Equal(Path.Combine(sResp, "pend_00_intpos.001"), oRet._FileTrn);
                Assert.True(File.Exists(Path.Combine(sResp, "cpv_00_intpos.001")));

                // Confirming with true reaches the client as a confirmation of NSU 000001 and
                // empties the reply folder.
                clsRetornoComprovante oFim = Tela(() => new clsTEF.clsTEF(null).TEF_FimTransacao(Terminal, true, oRet));
                Assert.Equal(clsRetornoComprovante.CdOk, oFim._Resultado);
                Assert.Equal(new[] { "000001" }, oCliente.Confirmadas);
                Assert.Empty(Directory.GetFiles(sResp));
            }
        }

        [Fact]
        public void VendaRecusadaPeloClienteTEFNaoFicaPendente()
        {
            Dial();
            using (new TefCliente.Cliente(sReq, sResp, 10000))
            {
                clsRetornoComprovante oRet = Vender(150, 0);
                Assert.Equal(clsRetornoComprovante.CdOkEr, oRet._Resultado);
                Assert.Equal("5", oRet._CdTEFRet);
                Assert.Equal("TRANSACAO NEGADA - SALDO INSUFICIENTE", oRet._MsgTEFRet);
                Assert.False(oRet._RequerConfirmacao);
                Assert.Empty(Directory.GetFiles(sResp));
            }
        }

        /// <summary>A sale left unconfirmed (the checkout fell over) is found at the next start and undone, as 001 VerTEFPendente does.</summary>
        [Fact]
        public void VendaPendenteEncontradaEDesfeita()
        {
            Dial();
            using (var oCliente = new TefCliente.Cliente(sReq, sResp, 10000))
            {
                // This sale is left unconfirmed: TEF_FimTransacao is never called for it.
                Assert.Equal(clsRetornoComprovante.CdOk, Vender(30, 0)._Resultado);

                List<clsRetornoComprovante> lPendentes = null;
                // The pending check runs through Tela, as at the checkout, and fills the list by
                // ref.
                Tela(() => new clsTEF.clsTEF(null).TEF_VerificarPendentes(Terminal, ref lPendentes));
                clsRetornoComprovante oPendente = Assert.Single(lPendentes);
                Assert.Equal("000001", oPendente._NSU);
                Assert.False(oPendente._TrnFinalizado);

                // Ending with false undoes the sale, so the client lists it under Desfeitas and
                // not Confirmadas.
                Assert.Equal(clsRetornoComprovante.CdOk, Tela(() => new clsTEF.clsTEF(null).TEF_FimTransacao(Terminal, false, oPendente))._Resultado);
                Assert.Equal(new[] { "000001" }, oCliente.Desfeitas);
                Assert.Empty(oCliente.Confirmadas);
                Assert.Empty(Directory.GetFiles(sResp));
            }
        }

        /// <summary>An approved reply left without a receipt needs no confirmation: the pending check lists nothing and removes the file.</summary>
        [Fact]
        public void RespostaSemComprovanteNaoFicaPendente()
        {
            Dial();
            Directory.CreateDirectory(sResp);
            // The reply file is written directly as key-value lines, with no receipt file beside
            // it.
            File.WriteAllLines(Path.Combine(sResp, "intpos.001"), new[] { "000-000 = CRT", "001-000 = 1217083000", "002-000 = 123456", "003-000 = 5000",
                "009-000 = 0", "010-000 = REDE TESTE", "012-000 = 000007", "030-000 = TRANSACAO APROVADA", "999-999 = 0" });

            List<clsRetornoComprovante> lPendentes = null;
            Tela(() => new clsTEF.clsTEF(null).TEF_VerificarPendentes(Terminal, ref lPendentes));
            // When nothing is pending the list stays null rather than becoming empty.
            Assert.Null(lPendentes);
            Assert.Empty(Directory.GetFiles(sResp));
        }

        /// <summary>With no TEF client answering, the request is withdrawn once the status file fails to come.</summary>
        [Fact]
        public void SemClienteTEFARequisicaoEhRetirada()
        {
            Dial();
            Directory.CreateDirectory(sReq);
            Directory.CreateDirectory(sResp);
            // Both folders exist, but no client writes a status file, so the sale ends in CdErTEF.
            clsRetornoComprovante oRet = Vender(50, 0);
            Assert.Equal(clsRetornoComprovante.CdErTEF, oRet._Resultado);
            Assert.Equal("TEF não responde !", oRet._Mensagem);
            // The request file is gone from sReq, and Tela has closed a window whose text starts
            // with 800010.
            Assert.Empty(Directory.GetFiles(sReq));
            Assert.Contains(lMostradas, s => s.StartsWith("800010"));
        }

        /// <summary>The PIX provider's accounts, from the administrative TEF menu (001 FormAdm ConsultaTEF).</summary>
        int Pix()
        {
            // Binding to port 0 lets the system pick a free port, which is then released and
            // handed to the API process.
            var oLivre = new TcpListener(IPAddress.Loopback, 0);
            oLivre.Start();
            int iPorta = ((IPEndPoint)oLivre.LocalEndpoint).Port;
            oLivre.Stop();
            string sDll = null;
            // Walks up from the test binaries' folder until stubs/PixApi/bin/PixApi.dll is found;
            // at the root GetDirectoryName returns null, which ends the search.
            for (string sDir = AppDomain.CurrentDomain.BaseDirectory; sDir != null && sDll == null; sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar)))
                if (File.Exists(Path.Combine(sDir, "stubs", "PixApi", "bin", "PixApi.dll")))
                    sDll = Path.Combine(sDir, "stubs", "PixApi", "bin", "PixApi.dll");
            Assert.NotNull(sDll);
            // Started with the keys the program holds (clsPIX_Matera.GetConfiguracao).
            oPix = Process.Start(new ProcessStartInfo("dotnet", "\"" + sDll + "\" " + iPorta + " YOUR_API_ACCESS_KEY YOUR_SECRET_KEY") { UseShellExecute = false, RedirectStandardOutput = true });
            // The first line the process prints must contain "listening" before any request is
            // sent.
            Assert.Contains("listening", oPix.StandardOutput.ReadLine());
            // Registers the VPOSPIX TEF, coded by its enum description and named by the
            // upper-cased enum name, with the API's URL.
            Tef(Publicas.EnumDescription(Publicas.enumTEF.VPOSPIX), Publicas.enumTEF.VPOSPIX.ToString().ToUpper(), "URL", "http://127.0.0.1:" + iPorta + "/");
            return iPorta;
        }

        [Fact]
        public void ContaPixCadastradaNaAPI()
        {
            Pix();
            // The administrative call registers the store's account with the API and returns the
            // JSON reply in _oRetornoGeneric; taxId is store 0001's CNPJ.
            clsRetornoComprovante oRet = Tela(() => new clsTEF.clsTEF(null).TEF_Administrativas(Terminal));
            Assert.Equal(clsRetornoComprovante.CdOk, oRet._Resultado);
            Assert.Contains("\"accountId\":\"00000001\"", (string)oRet._oRetornoGeneric);
            Assert.Contains("\"taxId\":\"12345678000195\"", (string)oRet._oRetornoGeneric);
        }

        [Fact]
        public void ContaPixRepetidaRecusadaPelaAPI()
        {
            Pix();
            Assert.Equal(clsRetornoComprovante.CdOk, Tela(() => new clsTEF.clsTEF(null).TEF_Administrativas(Terminal))._Resultado);
            // The same account is registered a second time, and the API's status 409 comes back as
            // _Resultado.
            clsRetornoComprovante oRet = Tela(() => new clsTEF.clsTEF(null).TEF_Administrativas(Terminal));
            Assert.Equal("409", oRet._Resultado);
            Assert.Contains("Já existe a conta 00000001", oRet._Mensagem);
        }

        public void Dispose()
        {
            try
            {
                // Kill throws InvalidOperationException when the process has already exited, and
                // that case is ignored.
                if (oPix != null) { oPix.Kill(); oPix.WaitForExit(5000); }
            }
            catch (InvalidOperationException) { }
            Environment.CurrentDirectory = sAnterior;
            // A folder that is locked or already partly deleted does not fail the test.
            try { Directory.Delete(sPasta, true); } catch (IOException) { }
        }
    }
}
