/*
 * Runs one integration task on a background thread as a polling loop. Depending on the second part
 * of its start parameter, it either copies product data from the oConexaoNexus source into the
 * oConexao database or sends the oConexao sales to oConexaoNexus as JSON. THStart owns the loop.
 * SuspendThread, ResumeThread and AbortThread run on other threads: they write enumStatus and then
 * wait until the loop answers through the bStatus flags. Product rows whose MD5 matches the one
 * saved in a JSON file under the TXT folder are skipped. Sales already sent are marked per day in
 * the INI file, and the processing day moves forward once every sale of that day is marked sent.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Auxiliares;
using static Auxiliares.Auxiliar;
using static Auxiliares.Publicas;
using clsIntegracoes.Forms;
using IntegracaoERP;
using IntegracaoERP.Conexao;
using IntegracaoERP.Comandos;
using clsIntegracaoERP;
using Nexus.Conexao;
using Nexus.JSON;
using static Nexus.JSON.Vendas;

namespace Nexus
{
    /// <summary>
    /// One instance is driven by a single THStart call. The control methods talk to that loop only
    /// through enumStatus and the bStatusAborted, bStatusSuspended and bStatusStarted flags, so
    /// none of them touches the task methods directly.
    /// </summary>
    public class clsNexus : IInterface
    {
        #region Atributos

        /// <summary>
        /// Log window opened by ExibirLog and closed and disposed by FecharLog, which AbortThread
        /// calls.
        /// </summary>
        private FormLogTarefas oFormTarefas;
        /// <summary>
        /// Serializer shared by EnviarVendas, which builds the sales JSON, and by the control-file
        /// read and write in GetControleProdutos and PutControleProdutos.
        /// </summary>
        private clsXMLJSonClass oXMLJSON;
        /// <summary>
        /// Task configuration (on/off flags, intervals, source database data). THStart reads it on
        /// every pass, so a replacement passed to AtualizarDadosConfiguracao takes effect on the
        /// next loop check.
        /// </summary>
        private IntegracoesCadastradas oDadosNexus;
        /// <summary>
        /// May arrive null from the constructor; ConectarKuiper then creates it. SuspendThread
        /// cancels and closes it from the control thread.
        /// </summary>
        private clsConexao oConexao;
        /// <summary>
        /// Created on the first ConectarNexus call from the database data in oDadosNexus at that
        /// moment. Later connects reuse the object but pass it the current oDadosBancoIntegracoes.
        /// </summary>
        private clsConexaoNexus oConexaoNexus;

        /// <summary>
        /// A null timer means the task is due now. After each run it is started or restarted, and
        /// the task runs again once ElapsedMilliseconds exceeds the configured interval.
        /// </summary>
        private Stopwatch swTimerProdutos;
        private Stopwatch swTimerVendas;

        #region Status

        /// <summary>
        /// Normal lifecycle: None from the constructor, Started when THStart begins, Suspending or
        /// Aborting as requested by the control methods, Aborted when the loop exits, and None
        /// again after AbortThread.
        /// </summary>
        private enum Status
        {
            Aborted,
            Aborting,
            ConnectionClosing,
            ConnectionClosed,
            None,
            Started,
            Suspending,
            Suspended
        }

        /// <summary>
        /// Written by both the loop thread and the control methods; it carries requests toward the
        /// loop.
        /// </summary>
        private Status enumStatus;
        /// <summary>
        /// Set true only in THStart's finally; AbortThread spins until it sees it.
        /// </summary>
        private bool bStatusAborted;
        /// <summary>
        /// The loop's acknowledgement that it has paused: SuspendThread waits for it, and
        /// ResumeThread clears it.
        /// </summary>
        private bool bStatusSuspended;
        /// <summary>
        /// True while THStart is running; SuspendThread and ResumeThread do nothing unless it is
        /// set.
        /// </summary>
        private bool bStatusStarted;

        #endregion

        /// <summary>
        /// INI file that holds the sales processing day and the per-sale sent markers used by
        /// Subir_Vendas and VerificarDataProcessamento.
        /// </summary>
        private string sINIIntegracao;
        /// <summary>
        /// Folder for the product MD5 control file, under the process working directory.
        /// </summary>
        private string sPathTXT;

        #endregion

        #region Eventos

        #region DisplayListViewMensagem

        public event DisplayListViewMensagemEvent DisplayListViewMensagem;

        /// <summary>
        /// In the calls below, sCampo "S" carries the run state shown for the task (such as
        /// running, stopped or finished) and "M" carries progress or error text. The null check
        /// avoids invoking an event that has no subscribers.
        /// </summary>
        public virtual void onDisplayListViewMensagem(string sCampo, string sItem, string sSubItem, string sTexto)
        {
            if (DisplayListViewMensagem != null)
                DisplayListViewMensagem.Invoke(sCampo, sItem, sSubItem, sTexto);
        }

        #endregion

        #region DisplayLogTarefa

        public event DisplayLogTarefaEvent DisplayLogTarefa;

        /// <summary>
        /// Raised for every log line. Calls pass "M" as sFuncao for progress counters and an empty
        /// string otherwise.
        /// </summary>
        public virtual void onDisplayLogTarefa(enumERPParceiros enumERPParceiros, string sTexto, string sSubItem,
            string sFuncao)
        {
            if (DisplayLogTarefa != null)
                DisplayLogTarefa.Invoke(enumERPParceiros, sTexto, sSubItem, sFuncao);
        }

        #endregion

        #region DisplayStatus

        public event DisplayStatusBarEvent DisplayStatusBar;

        public virtual void onDisplayStatusBar(string sTexto)
        {
            if (DisplayStatusBar != null)
                DisplayStatusBar.Invoke(sTexto);
        }

        #endregion

        #endregion

        #region Propriedades

        #region bF5

        /// <summary>
        /// Set true to force both tasks to run at once. The next loop pass drops the timers, which
        /// makes them look due, and clears this flag.
        /// </summary>
        public bool bF5 { get; set; }

        #endregion

        #endregion

        #region Variaveis

        /// <summary>
        /// Used only to wrap the final "Finalizado" message in THStart.
        /// </summary>
        private readonly object lockObject = new object();

        /// <summary>
        /// Filled by THStart from its parameter. They label every event and also form the INI
        /// section names, so two instances with the same pair would share sales markers.
        /// </summary>
        private string sItem = "";
        private string sSubItem = "";

        #endregion

        #region Construtor

        /// <summary>
        /// Sets up an idle worker without opening any connection. Connections are opened per task
        /// run by ConectarNexus and ConectarKuiper.
        /// </summary>
        public clsNexus(clsConexao poConexao, IntegracoesCadastradas poDadosNexus, string psINIIntegracao)
        {
            oXMLJSON = new clsXMLJSonClass();
            oFormTarefas = null;
            oConexao = poConexao;
            oDadosNexus = poDadosNexus;
            swTimerProdutos = null;
            swTimerVendas = null;
            enumStatus = Status.None;
            bStatusAborted = false;
            bStatusSuspended = false;
            bStatusStarted = false;
            sINIIntegracao = psINIIntegracao;
            sPathTXT = Path.Combine(Environment.CurrentDirectory, "TXT");
            // Ensures the folder exists before GetControleProdutos and PutControleProdutos build
            // file paths inside it.
            if (!Directory.Exists(sPathTXT)) Directory.CreateDirectory(sPathTXT);
            bF5 = false;
        }

        #endregion

        #region THStart

        /// <summary>
        /// Thread body. It loops until enumStatus becomes Aborting and wakes once per second. On
        /// each wake it runs the task named by sSubItem if that task is enabled and due, then
        /// reports the seconds left. A sSubItem other than "Produtos" or "Vendas" keeps the thread
        /// sleeping without work.
        /// </summary>
        public void THStart(object poParam)
        {
            string sTime;
            bStatusAborted = false;
            bStatusStarted = true;
            bStatusSuspended = false;

            try
            {
                // A null parameter becomes an empty string. The pieces are taken with
                // objSTR.RetString as parts 1 and 2 of a '|'-separated text.
                sTime = (poParam ?? "").ToString();
                sItem = objSTR.RetString(sTime, "|", 1).Trim();
                sSubItem = objSTR.RetString(sTime, "|", 2).Trim();
                sTime = sSubItem;
                onDisplayListViewMensagem("S", sItem, sSubItem, "Em execução");
                // Leaves an Aborting request made before the loop began untouched, so the while
                // condition exits at once.
                if (enumStatus != Status.Aborting) enumStatus = Status.Started;

                while (enumStatus != Status.Aborting)
                {
                    // Acknowledges a SuspendThread request by setting the flag that SuspendThread
                    // is waiting on. The loop keeps sleeping while the flag is set until
                    // ResumeThread clears it or Aborting arrives.
                    if (enumStatus == Status.Suspending) bStatusSuspended = true;

                    if (!bStatusSuspended)
                    {
                        if (bF5)
                        {
                            swTimerProdutos = null;
                            swTimerVendas = null;
                            bF5 = false;
                        }

                        // A null enable flag counts as "N". The task runs on the first pass and
                        // again once the timer passes TimeOutProdutos milliseconds.
                        if (sTime == "Produtos" && (oDadosNexus.Produtos ?? "N") == "S")
                        {
                            if (swTimerProdutos == null ||
                                swTimerProdutos.ElapsedMilliseconds > oDadosNexus.TimeOutProdutos)
                            {
                                Descer_Produtos();
                                // The timer is started after the task returns, so the interval
                                // counts from the end of a run. With 10000 ms and a 4 s run, the
                                // next run starts about 14 s after the previous start, plus up to
                                // 1 s of loop sleep.
                                if (swTimerProdutos == null)
                                {
                                    swTimerProdutos = new Stopwatch();
                                    swTimerProdutos.Start();
                                }
                                else
                                    swTimerProdutos.Restart();
                            }


                            // Shows the time left until the next run: the interval minus the
                            // elapsed milliseconds, divided by 1000 to give seconds.
                            onDisplayListViewMensagem("M", sItem, sSubItem,
                                "Verificar em " +
                                ((oDadosNexus.TimeOutProdutos - swTimerProdutos.ElapsedMilliseconds) / 1000).ToString() +
                                "s");
                        }
                        else if (sTime == "Vendas" && (oDadosNexus.Vendas ?? "N") == "S")
                        {
                            // Same scheduling as the products branch, using TimeOutVendas and the
                            // sales timer.
                            if (swTimerVendas == null || swTimerVendas.ElapsedMilliseconds > oDadosNexus.TimeOutVendas)
                            {
                                Subir_Vendas();
                                if (swTimerVendas == null)
                                {
                                    swTimerVendas = new Stopwatch();
                                    swTimerVendas.Start();
                                }
                                else
                                    swTimerVendas.Restart();
                            }

                            onDisplayListViewMensagem("M", sItem, sSubItem,
                                "Verificar em " +
                                ((oDadosNexus.TimeOutVendas - swTimerVendas.ElapsedMilliseconds) / 1000).ToString() +
                                "s");
                        }
                    }

                    Thread.Sleep(1000);
                }

                lock (lockObject)
                {
                    onDisplayListViewMensagem("S", sItem, sSubItem, "Finalizado");
                    Thread.Sleep(10);
                }
            }
            catch (Exception ex)
            {
                // Any exception leaves the loop for good. The thread ends after finally, so the
                // task stops until THStart is called again.
                onDisplayListViewMensagem("M", sItem, sSubItem, ex.Message);
                onDisplayListViewMensagem("S", sItem, sSubItem, "Exception");
            }
            finally
            {
                // Releases both waits: AbortThread polls bStatusAborted and SuspendThread polls
                // bStatusSuspended, so neither hangs once the thread ends, even after an
                // exception.
                bStatusAborted = true;
                bStatusSuspended = true;
                bStatusStarted = false;
                enumStatus = Status.Aborted;
                Thread.Sleep(100);
            }
        }

        #endregion

        #region AbortThread

        /// <summary>
        /// Blocks the caller until the loop has exited. First it suspends, which closes the
        /// connections and waits for a pause; then it closes the log window, requests Aborting and
        /// polls bStatusAborted every 100 ms.
        /// </summary>
        public void AbortThread()
        {
            onDisplayListViewMensagem("S", sItem, sSubItem, "Encerrando");
            onDisplayLogTarefa(enumERPParceiros.Nexus, "Encerrando !", sSubItem, "");
            Thread.Sleep(100);
            SuspendThread(true);
            FecharLog();
            // Set after the suspension so the paused loop meets the Aborting state on its next
            // check and leaves the while loop.
            enumStatus = Status.Aborting;
            while (!bStatusAborted)
            {
                Thread.Sleep(100);
            }

            // Resets the state so a later THStart does not see Aborted or Aborting left over from
            // this run.
            enumStatus = Status.None;
        }

        #endregion

        #region AtualizarDadosConfiguracao

        /// <summary>
        /// Swaps the configuration object. The running loop reads the new intervals and flags on
        /// its next pass.
        /// </summary>
        public void AtualizarDadosConfiguracao(IntegracoesCadastradas poDadosNexus)
        {
            this.oDadosNexus = poDadosNexus;
        }

        #endregion

        #region DadosConfiguracaoDefault

        /// <summary>
        /// Default configuration: products off and sales on, both with a 10000 ms interval, plus
        /// placeholder database data to be edited.
        /// </summary>
        public IntegracoesCadastradas DadosConfiguracaoDefault()
        {
            IntegracoesCadastradas oRetorno = new IntegracoesCadastradas();
            oRetorno.Codigo = clsEnum.ToDescriptionFromEnum(enumERPParceiros.Nexus);
            oRetorno.Descricao = enumERPParceiros.Nexus.ToString();
            oRetorno.Ativo = "S";
            oRetorno.Produtos = "N";
            oRetorno.oDadosBancoIntegracoes = new DadosBancoIntegracoes();
            oRetorno.oDadosBancoIntegracoes.sHost = "db0.erp.example";
            oRetorno.oDadosBancoIntegracoes.sBanco = "erp_loja";
            oRetorno.oDadosBancoIntegracoes.sUsuario = "kuiper";
            oRetorno.oDadosBancoIntegracoes.sSenha = "<senha>";
            oRetorno.oDadosBancoIntegracoes.sPorta = "34577";
            oRetorno.oDadosBancoIntegracoes.sSchema = "sysemp";
            oRetorno.TimeOutProdutos = 10000;
            oRetorno.Vendas = "S";
            oRetorno.TimeOutVendas = 10000;
            return oRetorno;
        }

        #endregion

        #region ExibirLog

        /// <summary>
        /// Reuses a form that is still visible. A hidden or closed form is disposed and rebuilt
        /// with this task's labels and a reference back to this worker.
        /// </summary>
        public void ExibirLog(string sDsIntegracao, string sDsTipo)
        {
            if (oFormTarefas == null || !oFormTarefas.Visible)
            {
                if (oFormTarefas != null)
                {
                    oFormTarefas.Dispose();
                    oFormTarefas = null;
                }

                oFormTarefas = new FormLogTarefas();
                oFormTarefas.Text = oFormTarefas.Text + " (" + sDsIntegracao + " - " + sDsTipo + ")";
                oFormTarefas._sSubItem = sSubItem;
                oFormTarefas._enumERPParceiros = enumERPParceiros.Nexus;
                oFormTarefas._IObject = this;
            }

            if (!oFormTarefas.Visible)
                oFormTarefas.Show();
        }

        #endregion

        #region ResumeThread

        /// <summary>
        /// Has an effect only while a started loop is paused. Clearing bStatusSuspended lets the
        /// loop run the task again on its next one-second check.
        /// </summary>
        public void ResumeThread()
        {
            if (bStatusStarted && bStatusSuspended)
            {
                enumStatus = Status.Started;
                bStatusAborted = false;
                bStatusSuspended = false;
                onDisplayListViewMensagem("S", sItem, sSubItem, "Em execuçao");
                onDisplayLogTarefa(enumERPParceiros.Nexus, "Continuar !", sSubItem, "");
                Thread.Sleep(100);
                enumStatus = Status.Started;
            }
        }

        #endregion

        #region SuspendThread

        /// <summary>
        /// Does nothing unless the loop is running and not yet paused. It cancels any running SQL
        /// and closes both connections, so a task blocked on a query can end early instead of
        /// finishing. Then it waits for the loop to set bStatusSuspended, which can take up to one
        /// loop pass.
        /// </summary>
        public void SuspendThread(bool bAbort)
        {
            if (bStatusStarted && !bStatusSuspended)
            {
                if (oConexao != null)
                {
                    oConexao.CancelExecSQL();
                    oConexao.CloseConnection();
                }

                if (oConexaoNexus != null)
                {
                    oConexaoNexus.CancelExecSQL();
                    oConexaoNexus.CloseConnection();
                }

                // From this point Continue returns false, so a task in progress stops at its next
                // checkpoint even before the loop acknowledges the pause.
                enumStatus = Status.Suspending;
                while (!bStatusSuspended)
                {
                    Thread.Sleep(100);
                }

                onDisplayListViewMensagem("S", sItem, sSubItem, "Parado");
                onDisplayLogTarefa(enumERPParceiros.Nexus, "PAUSADO !", sSubItem, "");
            }
        }

        #endregion

        #region Métodos Privados

        #region ConectarKuiper

        /// <summary>
        /// Returns true only when Conectar succeeds. An exception is turned into log and list
        /// messages plus a 300 ms pause and a false result, so callers just skip the task.
        /// </summary>
        private bool ConectarKuiper(TipoConexao enumTipoConexao)
        {
            onDisplayLogTarefa(enumERPParceiros.Nexus, "Conectando (Kuiper)", sSubItem, "");
            bool bRetorno = false;
            try
            {
                if (oConexao == null) oConexao = new clsConexao();
                bRetorno = oConexao.Conectar(enumTipoConexao);
            }
            catch (Exception ex)
            {
                onDisplayLogTarefa(enumERPParceiros.Nexus, "ConectarKuiper: " + ex.Message, sSubItem, "");
                onDisplayListViewMensagem("M", sItem, sSubItem, "Kuiper: " + ex.Message);
                Thread.Sleep(300);
            }
            finally
            {
                if (bRetorno) onDisplayLogTarefa(enumERPParceiros.Nexus, "Conectado (Kuiper) !", sSubItem, "");
            }

            return bRetorno;
        }

        #endregion

        #region ConectarNexus

        /// <summary>
        /// Same contract as ConectarKuiper for the source connection. The connection object is
        /// created only on the first call and then reused.
        /// </summary>
        private bool ConectarNexus()
        {
            bool bRetorno = false;
            try
            {
                onDisplayListViewMensagem("M", sItem, sSubItem, "Conectando a Nexus");
                onDisplayLogTarefa(enumERPParceiros.Nexus, "Conectando (Nexus)", sSubItem, "");
                if (oConexaoNexus == null)
                    oConexaoNexus = new clsConexaoNexus(oDadosNexus.oDadosBancoIntegracoes);
                bRetorno = oConexaoNexus.Conectar(oDadosNexus.oDadosBancoIntegracoes);
            }
            catch (Exception ex)
            {
                onDisplayLogTarefa(enumERPParceiros.Nexus, "ConectarNexus: " + ex.Message, sSubItem, "");
                onDisplayListViewMensagem("M", sItem, sSubItem, "Nexus: " + ex.Message);
                Thread.Sleep(300);
            }
            finally
            {
                if (bRetorno) onDisplayLogTarefa(enumERPParceiros.Nexus, "Conectado (Nexus)", sSubItem, "");
            }

            return bRetorno;
        }

        #endregion

        #region Continue

        /// <summary>
        /// The single checkpoint used by both tasks. It passes only while the state is Started and
        /// neither flag is set, so any suspend or abort request makes it false and logs a stop
        /// message.
        /// </summary>
        private bool Continue()
        {
            bool sRetorno = true;
            sRetorno = enumStatus == Status.Started && !bStatusSuspended && !bStatusAborted;
            if (!sRetorno)
                onDisplayLogTarefa(enumERPParceiros.Nexus, "Solicitado Paralização !", sSubItem, "");
            return sRetorno;
        }

        #endregion

        #region Descer Produtos

        /// <summary>
        /// Product task. It reads products and lots from the source and closes that connection. It
        /// then pushes distinct lines, attributes and units, rereads them to get their codes, and
        /// writes changed products with their stock in batches of 10. Lots, alternative codes and
        /// the MD5 control file follow. A stop request between steps throws, and the catch logs it.
        /// </summary>
        private void Descer_Produtos()
        {
            DataTable odtProdutos;
            DataTable odtLotes;
            DataTable odtLinhas;
            DataTable odtAtributo1;
            DataTable odtAtributo2;
            DataTable odtUnidades;
            DataRow[] orwCodigoAlternativo;
            TXTProdutos oTXTProdutos = null;
            try
            {
                // Short-circuit: the oConexao connection is attempted only if the source
                // connected. finally closes both either way.
                if (ConectarNexus() && ConectarKuiper(TipoConexao.Descarga))
                {
                    onDisplayLogTarefa(enumERPParceiros.Nexus, "Verificando Produtos (Nexus)", sSubItem, "");
                    onDisplayListViewMensagem("M", sItem, sSubItem, "Verificando Produtos (Nexus)");
                    odtProdutos = oConexaoNexus.GetProdutos();

                    onDisplayLogTarefa(enumERPParceiros.Nexus, "Verificando Lotes (Nexus)", sSubItem, "");
                    onDisplayListViewMensagem("M", sItem, sSubItem, "Verificando Lotes (Nexus)");
                    odtLotes = oConexaoNexus.GetLotes();

                    odtLinhas = null;
                    odtAtributo1 = null;
                    odtAtributo2 = null;
                    odtUnidades = null;
                    orwCodigoAlternativo = null;
                    
                    // All source data is already in memory, so the source connection is released
                    // before the long local writes. finally disconnects it again.
                    if(oConexaoNexus != null) oConexaoNexus.DesconectarNexus();
                    bool bVerificarProdutos, bArqTxtProdutos = false;

                    if (odtProdutos != null && odtProdutos.Rows.Count > 0)
                    {
                        // Loads the previous run's hashes, with every entry marked "E". Products
                        // seen in this run are re-marked, so entries still "E" at save time belong
                        // to products no longer returned.
                        GetControleProdutos(sPathTXT, ref oTXTProdutos);
                        
                        // ToTable with true as its first argument keeps only distinct values of
                        // the listed columns, giving one row per line, attribute or unit.
                        odtLinhas = odtProdutos.DefaultView.ToTable(true, new[] { "dsc_linha_produto" });
                        odtAtributo1 = odtProdutos.DefaultView.ToTable(true, new[] { "dsc_atributo_1" });
                        odtAtributo2 = odtProdutos.DefaultView.ToTable(true, new[] { "dsc_atributo_2" });
                        odtUnidades = odtProdutos.DefaultView.ToTable(true, new[] { "cod_unidade", "dsc_unidade" });
                        // Products that have an alternative code but no alternative maker code are
                        // saved for the final PutProdutosCodigoAlternativo step.
                        orwCodigoAlternativo = odtProdutos.Select(
                            "cod_alternativo <> '' and cod_fabricante_alternativo = ''");


                        //Linhas Produtos
                        if (odtLinhas != null && odtLinhas.Rows.Count > 0)
                        {
                            // After each Put, the distinct table is replaced by the full table
                            // read back through GetAll. The product loop then looks up codes by
                            // description in these reloaded tables.
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Linhas (Kuiper)", sSubItem, "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Linhas (Kuiper)");
                            oConexao.PutProdutosLinhas(odtLinhas);
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }

                            odtLinhas = oConexao.GetAll(clsComandos.SelectLinhas());
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }
                        }

                        //Atributo 1 Produtos
                        if (odtAtributo1 != null && odtAtributo1.Rows.Count > 0)
                        {
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Atributos 1 (Kuiper)", sSubItem, "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Atributos 1 (Kuiper)");
                            oConexao.PutProdutosAtributo1(odtAtributo1);
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }

                            odtAtributo1 = oConexao.GetAll(clsComandos.SelectAtributo1());
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }
                        }

                        //Atributo 2 Produtos
                        if (odtAtributo2 != null && odtAtributo2.Rows.Count > 0)
                        {
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Atributos 2 (Kuiper)", sSubItem, "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Atributos 2 (Kuiper)");
                            oConexao.PutProdutosAtributo2(odtAtributo2);
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }

                            odtAtributo2 = oConexao.GetAll(clsComandos.SelectAtributo2());
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }
                        }

                        //Unidades Produtos
                        if (odtUnidades != null && odtUnidades.Rows.Count > 0)
                        {
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Unidades Produtos (Kuiper)", sSubItem,
                                "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Unidades Produtos (Kuiper)");
                            oConexao.PutProdutosUnidades(odtUnidades);
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }

                            odtUnidades = oConexao.GetAll(clsComandos.SelectUnidades());
                            if (!Continue())
                            {
                                throw new Exception("Solicitado Parada da Tarefa !");
                            }
                        }
                    }

                    //Produtos
                    if (odtProdutos != null && odtProdutos.Rows.Count > 0)
                    {
                        // Changed products add their SQL to sbSqlLote and a DTO to lstProdutos.
                        // The list only counts rows in the current batch.
                        List<DTOProdutos> lstProdutos = new List<DTOProdutos>();
                        DTOProdutosEstoques oEstoque = new DTOProdutosEstoques();
                        StringBuilder sbSqlLote = new StringBuilder();
                        DataRow oProdLotes = null;
                        decimal nMargem;
                        int nI = 1;
                        int nCount = odtProdutos.Rows.Count;

                        onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Produtos (Kuiper)", sSubItem, "");
                        onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Produtos (Kuiper)");
                        onDisplayLogTarefa(enumERPParceiros.Nexus, nI + " / " + nCount, sSubItem, "");
                        onDisplayListViewMensagem("M", sItem, sSubItem, nI + " / " + nCount);

                        foreach (DataRow dr in odtProdutos.Rows)
                        {
                            // A stop request breaks out instead of throwing, so the partial batch
                            // below is still written before the later checkpoint throws.
                            if (!Continue())
                            {
                                break;
                            }

                            // Codes longer than 14 characters are logged and not written.
                            if (dr["cod_produto"].ToString().Count() <= 14)
                            {
                                // The row's hash equals the saved one, so the row is skipped.
                                // Progress is reported on every 100th counter value.
                                bVerificarProdutos = VerificarMD5WithTXT(ref oTXTProdutos, dr);
                                if (bVerificarProdutos)
                                {
                                    if (nI % 100 == 0)
                                    {
                                        onDisplayLogTarefa(enumERPParceiros.Nexus, nI + " / " + nCount, sSubItem, "M");
                                        onDisplayListViewMensagem("M", sItem, sSubItem, nI + " / " + nCount);
                                        Thread.Sleep(100);
                                    }

                                    nI++;
                                    continue;
                                }

                                // At least one row changed, so the control file is saved at the
                                // end of the run.
                                bArqTxtProdutos = true;

                                // An empty DSC_PRODUTO falls back to DSC_TECNICO. Each code comes
                                // from the reloaded tables by matching the description after
                                // passing it through the DTO GetDescricao helpers; no match gives
                                // an empty code.
                                lstProdutos.Add(new DTOProdutos
                                {
                                    COD_PRODUTO = dr["COD_PRODUTO"].ToString(),
                                    DSC_PRODUTO = (dr["DSC_PRODUTO"].ToString() == string.Empty
                                        ? dr["DSC_TECNICO"].ToString()
                                        : dr["DSC_PRODUTO"].ToString()),
                                    DSC_TECNICO = dr["DSC_TECNICO"].ToString(),
                                    COD_ATRIBUTO_1 = GetValorCampoTabela(odtAtributo1, oProdLotes, "dsc_atributo_1",
                                        "cod_atributo_1",
                                        DTOProdutosAtributo1.GetDescricao(dr["dsc_atributo_1"].ToString())),
                                    COD_ATRIBUTO_2 = GetValorCampoTabela(odtAtributo2, oProdLotes, "dsc_atributo_2",
                                        "cod_atributo_2",
                                        DTOProdutosAtributo2.GetDescricao(dr["dsc_atributo_2"].ToString())),
                                    COD_LINHA_PRODUTO = GetValorCampoTabela(odtLinhas, oProdLotes,
                                        "dsc_linha_produto",
                                        "cod_linha_produto",
                                        DTOFabricantes.GetDescricao(dr["dsc_linha_produto"].ToString())),
                                    COD_UNIDADE = GetValorCampoTabela(odtUnidades, oProdLotes, "dsc_unidade",
                                        "cod_unidade",
                                        DTOFabricantes.GetDescricao(dr["dsc_unidade"].ToString()))
                                });
                                // Converts the INSERT/UPDATE of the product just added into a
                                // batch statement.
                                sbSqlLote.AppendLine(
                                    lstProdutos[lstProdutos.Count - 1].SQL_AddParametrosEmLote(
                                        lstProdutos[lstProdutos.Count - 1].SQL_InsertUpdate()));

                                // The packaging quantity is normalized to at least 1 in the row
                                // itself. The hash was taken earlier from the original value.
                                if ((decimal)dr["QTA_EMBALAGEM"] <= 0)
                                    dr["QTA_EMBALAGEM"] = 1;

                                // Margin is markup over cost in percent. With cost 8 and price 10:
                                // (10 - 8) / 8 * 100 = 25. A cost of 0 or less skips the division,
                                // and PER_MARGEM gets that cost value.
                                nMargem = (decimal)dr["VALOR_COMPRA"];

                                if (nMargem > 0)
                                {
                                    nMargem = (((decimal)dr["VALOR_VENDA"]) - nMargem) / nMargem * 100;
                                }

                                // Caps the margin at 9999.9999 and logs the product. With cost
                                // 0.01 and price 10 the markup is 99900, which is stored as
                                // 9999.9999. Negative margins are kept.
                                if (nMargem > 9999.9999m)
                                {
                                    onDisplayLogTarefa(enumERPParceiros.Nexus,
                                        "Verifique Venda x Custo: " + dr["cod_produto"].ToString(), sSubItem, "");
                                    onDisplayLogTarefa(enumERPParceiros.Nexus, "", sSubItem, "");
                                    nMargem = 9999.9999m;
                                }


                                // The stock row uses the connection's contract as store code.
                                // Source status "F" maps to "A" and any other to "E".
                                // FLAG_CONTROLE is "S" when the processed line description
                                // contains PSICOTROPICO in upper case.
                                oEstoque = new DTOProdutosEstoques
                                {
                                    COD_LOJA = oConexao.oDadosBanco.sContrato,
                                    COD_PRODUTO = dr["COD_PRODUTO"].ToString(),
                                    STATUS_PRODUTO = (dr["STATUS_PRODUTO"].ToString() == "F" ? "A" : "E"),
                                    QTA_EMBALAGEM = (decimal)dr["QTA_EMBALAGEM"],
                                    VALOR_COMPRA = (decimal)dr["VALOR_COMPRA"],
                                    VALOR_VENDA = (decimal)dr["VALOR_VENDA"],
                                    PER_MARGEM = Math.Round(nMargem, 4),
                                    QTA_ESTOQUE = (decimal)dr["QTA_ESTOQUE"],
                                    FLAG_CONTROLE =
                                        DTOProdutosLinhas.GetDescricao(dr["dsc_linha_produto"].ToString()).ToUpper()
                                            .Contains("PSICOTROPICO")
                                            ? "S"
                                            : "N"
                                };

                                sbSqlLote.AppendLine(
                                    oEstoque.SQL_AddParametrosEmLote(oEstoque.SQL_InsertUpdate()));
                            }
                            else
                            {
                                onDisplayLogTarefa(enumERPParceiros.Nexus,
                                    "EAN " + dr["cod_produto"].ToString() + ", Maior que 14 Caracteres", sSubItem, "");
                                onDisplayLogTarefa(enumERPParceiros.Nexus, "", sSubItem, "");
                            }

                            // Flushes once 10 changed products have built up; skipped rows do not
                            // count toward the 10.
                            if (lstProdutos.Count >= 10 && sbSqlLote.ToString() != string.Empty)
                            {
                                onDisplayLogTarefa(enumERPParceiros.Nexus, nI + " / " + nCount, sSubItem, "M");
                                onDisplayListViewMensagem("M", sItem, sSubItem, nI + " / " + nCount);
                                oConexao.PutProdutos(sbSqlLote);
                                lstProdutos.Clear();
                                sbSqlLote.Clear();
                            }

                            nI++;
                        }

                        // Writes the last batch of fewer than 10 products, including a batch cut
                        // short by a stop request.
                        if (lstProdutos.Count > 0 && sbSqlLote.ToString() != string.Empty)
                        {
                            onDisplayLogTarefa(enumERPParceiros.Nexus, nI + " / " + nCount, sSubItem, "M");
                            onDisplayListViewMensagem("M", sItem, sSubItem, nI + " / " + nCount);
                            oConexao.PutProdutos(sbSqlLote);
                        }

                        // After the loop the counter is one past the last row, so the
                        // pre-decrement prints the processed count. For example, 250 rows end with
                        // nI 251, which is shown as 250.
                        onDisplayLogTarefa(enumERPParceiros.Nexus, --nI + " / " + nCount, sSubItem, "M");
                        if (!Continue())
                        {
                            throw new Exception("Solicitado Parada da Tarefa !");
                        }

                        //Lotes Produtos
                        if (odtLotes != null && odtLotes.Rows.Count > 0)
                        {
                            // Lots and alternative codes are sent whole, without MD5 filtering, on
                            // every run that returned products.
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Lotes (Kuiper)", sSubItem, "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Lotes (Kuiper)");
                            oConexao.PutProdutosLotes(odtLotes);
                        }

                        //Codigo Alternativo
                        if (orwCodigoAlternativo != null && orwCodigoAlternativo.Count() > 0)
                        {
                            onDisplayLogTarefa(enumERPParceiros.Nexus, "Atualizando Codigos Alternativos (Kuiper)", sSubItem,
                                "");
                            onDisplayListViewMensagem("M", sItem, sSubItem, "Atualizando Codigos Alternativos (Kuiper)");
                            oConexao.PutProdutosCodigoAlternativo(orwCodigoAlternativo);
                        }

                        // The file is saved only when some product changed. Entries left "E" are
                        // dropped there.
                        if (bArqTxtProdutos) PutControleProdutos(sPathTXT, oTXTProdutos);
                    }

                    Thread.Sleep(100);
                    onDisplayListViewMensagem("M", sItem, sSubItem, "");
                }
            }
            catch (Exception ex)
            {
                // Stop requests arrive here as exceptions too. Work already written to the
                // database stays, and the control file is not saved.
                onDisplayLogTarefa(enumERPParceiros.Nexus, ex.ToString(), sSubItem, "");
                onDisplayListViewMensagem("M", sItem, sSubItem, ex.Message);
                Thread.Sleep(500);
            }
            finally
            {
                if (oConexaoNexus != null) oConexaoNexus.DesconectarNexus();
                if (oConexao != null) oConexao.DesConectar();
                onDisplayLogTarefa(enumERPParceiros.Nexus, "", sSubItem, "");
            }
        }

        #endregion

        #region EnviarVendas

        /// <summary>
        /// Builds one order document from the sale row, its item and payment rows and the store
        /// row, serializes it and sends it to the source. With sFuncao "T" it is a return: status
        /// TROCA, suffix 3, no prices. Otherwise sts_venda "Q" gives FATURADO/0, "C" gives
        /// CANCELADO/1 and anything else DEVOLVIDO/2. It returns false on any exception or empty
        /// JSON.
        /// </summary>
        private bool EnviarVendas(string sFuncao, DataRow odtDadosLoja, DataRow oVendas, DataRow[] oVendaProdutos,
            DataRow[] oVendaPagamentos)
        {
            Envio oEnvio = null;
            bool bRetono = false;


            try
            {
                oEnvio = new Envio();
                string sValor, sValor3;
                int nVal = 0;
                int nVal2 = 0;
                decimal nVal3 = 0;
                decimal nVal4 = 0;
                if (sFuncao == "T")
                {
                    sValor = "TROCA";
                    sValor3 = "3";
                }
                else
                {
                    if (oVendas["sts_venda"].ToString() == "Q")
                    {
                        sValor = "FATURADO";
                        sValor3 = "0";
                    }
                    else if (oVendas["sts_venda"].ToString() == "C")
                    {
                        sValor = "CANCELADO";
                        sValor3 = "1";
                    }
                    else
                    {
                        sValor = "DEVOLVIDO";
                        sValor3 = "2";
                    }
                }

                oEnvio.status = sValor;
                oEnvio.data_pedido = objDATA.DToST((DateTime)oVendas["dta_hra_venda"], false);
                // The order id is the sale number, then the date-time text with spaces and colons
                // removed, then the status suffix. A sale and its return therefore get different
                // ids.
                oEnvio.pedido_id = oVendas["nro_venda"].ToString() + oEnvio.data_pedido.Replace(" ", "")
                    .Replace(":", "")
                    .Trim() + sValor3;
                oEnvio.integracao_id = 1;
                // Applied after pedido_id is built, so the id has no dashes. A leading yyyyMMdd
                // becomes yyyy-MM-dd.
                oEnvio.data_pedido = oEnvio.data_pedido.Insert(4, "-").Insert(7, "-");
                oEnvio.total_pedido = (float)((decimal)oVendas["vlr_venda"]);
                // A non-numeric user code leaves vendedor_id at 0.
                int.TryParse(oVendas["cod_usuario_sistema"].ToString(), out nVal2);
                oEnvio.vendedor_id = nVal2;

                Produto[] oProdutos = null;
                Pagamento[] oPagamentos = null;
                Faturamento[] oFaturamento = null;

                oEnvio.comprador = new Comprador();

                // Buyer data is read only for sales with a client. A dependent consumer with a CPF
                // is preferred; otherwise the client's own record is used when it has cnpj_cpf.
                if (oVendas["cod_cliente"].ToString() != string.Empty)
                {
                    oEnvio.comprador.pais = oVendas["pais"].ToString();
                    if (oVendas["cod_consumidor"].ToString() != string.Empty &&
                        oVendas["cpf_dep"].ToString() != string.Empty)
                    {
                        oEnvio.comprador.bairro = oVendas["bairro_dep"].ToString();
                        oEnvio.comprador.celular = oVendas["nro_celular_dep"].ToString();
                        oEnvio.comprador.cep = oVendas["nro_cep_dep"].ToString().Replace("-", "").Replace(".", "")
                            .Trim();
                        oEnvio.comprador.cidade = oVendas["municipio_dep"].ToString();
                        oEnvio.comprador.complemento = oVendas["compl_logr_dep"].ToString();
                        oEnvio.comprador.documento = oVendas["cpf_dep"].ToString();
                        oEnvio.comprador.endereco = oVendas["nome_logradouro_dep"].ToString();
                        oEnvio.comprador.fone = oVendas["nro_fone_dep"].ToString();
                        oEnvio.comprador.nome = oVendas["nome_consumidor"].ToString();
                        oEnvio.comprador.numero = oVendas["nro_imovel_dep"].ToString();
                        oEnvio.comprador.uf = oVendas["uf_dep"].ToString();
                    }
                    else if (oVendas["cnpj_cpf"].ToString() != string.Empty)
                    {
                        oEnvio.comprador.bairro = oVendas["bairro"].ToString();
                        oEnvio.comprador.celular = oVendas["nro_celular"].ToString();
                        oEnvio.comprador.cep = oVendas["nro_cep"].ToString().Replace("-", "").Replace(".", "")
                            .Trim();
                        oEnvio.comprador.cidade = oVendas["municipio"].ToString();
                        oEnvio.comprador.complemento = oVendas["complemento"].ToString();
                        oEnvio.comprador.documento = oVendas["cnpj_cpf"].ToString();
                        oEnvio.comprador.endereco = oVendas["nome_logradouro"].ToString();
                        oEnvio.comprador.fone = oVendas["nro_ddd"].ToString().Trim() +
                                                oVendas["nro_fone"].ToString();
                        oEnvio.comprador.nome = oVendas["nome_fantasia"].ToString();
                        oEnvio.comprador.numero = oVendas["nro_imovel"].ToString();
                        oEnvio.comprador.uf = oVendas["uf"].ToString();
                    }
                }

                // Any buyer field still empty is filled: document and name with fixed values, and
                // address and phone from the store's own row.
                if (string.IsNullOrEmpty(oEnvio.comprador.documento)) oEnvio.comprador.documento = "47393561042";
                if (string.IsNullOrEmpty(oEnvio.comprador.nome)) oEnvio.comprador.nome = "CONSUMIDOR";
                if (string.IsNullOrEmpty(oEnvio.comprador.bairro))
                    oEnvio.comprador.bairro = odtDadosLoja["dsc_bairro"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.cep))
                    oEnvio.comprador.cep = odtDadosLoja["nro_cep"].ToString().Replace("-", "").Replace(".", "")
                        .Trim();
                if (string.IsNullOrEmpty(oEnvio.comprador.cidade))
                    oEnvio.comprador.cidade = odtDadosLoja["dsc_municipio"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.complemento))
                    oEnvio.comprador.complemento = odtDadosLoja["dsc_complemento"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.endereco))
                    oEnvio.comprador.endereco = odtDadosLoja["dsc_endereco"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.fone))
                    oEnvio.comprador.fone = odtDadosLoja["nro_ddd"].ToString().Trim() +
                                            odtDadosLoja["nro_telefone"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.numero))
                    oEnvio.comprador.numero = odtDadosLoja["nro_imovel"].ToString();
                if (string.IsNullOrEmpty(oEnvio.comprador.uf)) oEnvio.comprador.uf = odtDadosLoja["uf"].ToString();

                oEnvio.entrega = new Entrega();
                // The delivery address is filled only when the sale has one. Its phone falls back
                // to the cellular number when DDD plus phone is empty.
                if (oVendas["entrega_dsc_endereco"].ToString() != string.Empty)
                {
                    oEnvio.entrega.bairro = oVendas["entrega_dsc_bairro"].ToString();
                    oEnvio.entrega.cep =
                        oVendas["entrega_nro_cep"].ToString().Replace("-", "").Replace(".", "").Trim();
                    oEnvio.entrega.cidade = oVendas["entrega_dsc_municipio"].ToString();
                    oEnvio.entrega.complemento = oVendas["entrega_dsc_complemento"].ToString();
                    oEnvio.entrega.endereco = oVendas["entrega_dsc_endereco"].ToString();
                    oEnvio.entrega.fone = oVendas["entrega_nro_ddd"].ToString().Trim() +
                                          oVendas["entrega_nro_telefone"].ToString().Trim();
                    oEnvio.entrega.nome = oEnvio.comprador.nome;
                    oEnvio.entrega.numero = oVendas["entrega_nro_imovel"].ToString();
                    oEnvio.entrega.uf = oVendas["entrega_uf"].ToString();
                    if (string.IsNullOrEmpty(oEnvio.entrega.fone))
                    {
                        oEnvio.entrega.fone = oVendas["entrega_nro_celular"].ToString().Trim();
                    }
                }

                // Sales without delivery data still send an Entrega with fixed name and shipping
                // texts.
                if (string.IsNullOrEmpty(oEnvio.entrega.nome))
                {
                    oEnvio.entrega.nome = "BALCAO";
                }

                if (string.IsNullOrEmpty(oEnvio.entrega.forma_envio))
                {
                    oEnvio.entrega.forma_envio = "LOJA AURORA";
                }

                // Grows the array by one per item; the condition is the same as i < Count. With no
                // rows, oProdutos stays null.
                for (int i = 0; !(i > oVendaProdutos.Count() - 1); i++)
                {
                    Array.Resize(ref oProdutos, i + 1);
                    oProdutos[i] = new Produto();
                    // The quantity is cast to int, which truncates, and made positive: -2.0 gives
                    // 2 and 1.5 gives 1. The discount is the sum of the three discount columns.
                    nVal3 = (decimal)oVendaProdutos[i]["qtd_pedido"];
                    nVal4 = (decimal)oVendaProdutos[i]["vlr_desc_1"] +
                            (decimal)oVendaProdutos[i]["vlr_desc_2"] +
                            (decimal)oVendaProdutos[i]["vlr_desc_3"];

                    int.TryParse(oVendaProdutos[i]["ide_seqfis"].ToString(), out nVal);
                    oProdutos[i].sequencia = Math.Abs(nVal);
                    oProdutos[i].sku = oVendaProdutos[i]["cod_produto"].ToString();
                    oProdutos[i].descricao = oVendaProdutos[i]["dsc_produto"].ToString();
                    oProdutos[i].qtde = Math.Abs((int)nVal3);
                    // Returns send only sequence, code, description and quantity; the price fields
                    // stay at their defaults.
                    if (sFuncao != "T")
                    {
                        oProdutos[i].desconto = (float)nVal4;
                        oProdutos[i].valor_unitario = (float)((decimal)oVendaProdutos[i]["vlr_item"]);
                        oProdutos[i].valor_total = (float)((decimal)oVendaProdutos[i]["vlr_liquido"]);
                    }
                }

                oEnvio.produtos = oProdutos;

                // The return call passes null here, so its document carries no payment list.
                if (oVendaPagamentos != null)
                {
                    for (int i = 0; !(i > oVendaPagamentos.Count() - 1); i++)
                    {
                        Array.Resize(ref oPagamentos, i + 1);
                        oPagamentos[i] = new Pagamento();

                        int.TryParse(oVendaPagamentos[i]["ide_seqfis"].ToString(), out nVal);
                        oPagamentos[i].sequencia = nVal;
                        oPagamentos[i].data = objDATA.DToST((DateTime)oVendaPagamentos[i]["dta_hra_movimentacao"],
                            false);
                        // Payment dates become yyyy-MM-dd with 'T' between date and time.
                        oPagamentos[i].data = oPagamentos[i].data.Insert(4, "-").Insert(7, "-").Replace(" ", "T");
                        oPagamentos[i].forma = oVendaPagamentos[i]["dsc_meio_pagto"].ToString();
                        oPagamentos[i].valor = (float)((decimal)oVendaPagamentos[i]["vlr_pagamento"]);
                        oPagamentos[i].identificacao = oVendaPagamentos[i]["cod_meio_pagamento"].ToString();
                        oPagamentos[i].parcelas = (int)oVendaPagamentos[i]["qtd_parcelas"];
                        // For payment code "3" the card name replaces the method text when bank
                        // and card are both present. The transaction id is then appended, giving,
                        // say, "CARTAO - 12345".
                        if (oPagamentos[i].identificacao == "3")
                        {
                            if (oVendaPagamentos[i]["cod_banco"].ToString() != string.Empty &&
                                oVendaPagamentos[i]["dsc_cartao"].ToString() != string.Empty)
                            {
                                oPagamentos[i].forma = oVendaPagamentos[i]["dsc_cartao"].ToString();
                            }

                            oPagamentos[i].forma += " - " + oVendaPagamentos[i]["ide_transacao"].ToString();
                        }
                    }

                    oEnvio.pagamentos = oPagamentos;
                }

                // Exactly one invoice entry is sent. It uses the electronic note number and key if
                // both exist, otherwise the control number and access key, otherwise coo as the
                // number with empty series and key.
                Array.Resize(ref oFaturamento, 1);
                oFaturamento[0] = new Faturamento();

                if (oVendas["nro_nota"].ToString() != string.Empty && oVendas["key_eletronica"].ToString() != String.Empty)
                {
                    oFaturamento[0].serie = oVendas["nro_serie_nota"].ToString();
                    oFaturamento[0].nf = oVendas["nro_nota"].ToString();
                    oFaturamento[0].chave = oVendas["key_eletronica"].ToString();
                }
                else if (oVendas["nro_controle"].ToString() != string.Empty && oVendas["key_acesso"].ToString() != String.Empty)
                {
                    oFaturamento[0].serie = oVendas["nro_serie"].ToString();
                    oFaturamento[0].nf = oVendas["nro_controle"].ToString();
                    oFaturamento[0].chave = oVendas["key_acesso"].ToString();
                }
                else
                {
                    oFaturamento[0].serie = "";
                    oFaturamento[0].nf = oVendas["coo"].ToString();
                    oFaturamento[0].chave = "";
                }

                oEnvio.faturamento = oFaturamento;

                // Nothing is sent when serialization yields an empty string, and the result stays
                // false.
                sValor = oXMLJSON.GerarClassToJSON<Envio>(oEnvio);
                if (!string.IsNullOrEmpty(sValor))
                {
                    bRetono = oConexaoNexus.PutVendas(oEnvio, sValor, 4, "KUIPER");
                }
            }
            catch (Exception ex)
            {
                bRetono = false;
                onDisplayLogTarefa(enumERPParceiros.Nexus, ex.ToString(), sSubItem, "");
                onDisplayListViewMensagem("M", sItem, sSubItem, ex.Message);
                Thread.Sleep(500);
            }

            return bRetono;
        }

        #endregion

        #region FecharLog

        /// <summary>
        /// Closes a visible form before disposing it and clears the field so ExibirLog builds a new
        /// one.
        /// </summary>
        private void FecharLog()
        {
            if (oFormTarefas != null)
            {
                if (oFormTarefas.Visible) oFormTarefas.Close();
                oFormTarefas.Dispose();
                oFormTarefas = null;
            }
        }

        #endregion

        #region GetValorCampoTabela

        /// <summary>
        /// Returns sCampoResult from the first row whose sCampoChave equals sConteudo, or "" if
        /// none matches. Single quotes are doubled for the Select filter, so D'AGUA becomes
        /// D''AGUA. The oRow argument is only used as a local.
        /// </summary>
        private string GetValorCampoTabela(DataTable odtDados, DataRow oRow, string sCampoChave, string sCampoResult,
            string sConteudo)
        {
            oRow = odtDados.Select(sCampoChave + " = '" + (sConteudo ?? "").Replace("'", "''") + "'").FirstOrDefault();
            return (oRow != null ? oRow[sCampoResult].ToString() : "");
        }

        #endregion

        #region GetControleProdutos

        /// <summary>
        /// Reads the Nexus_Produtos.txt JSON into oTXT and marks every entry "E". If the content
        /// deserializes to null, the file is deleted. A missing file leaves oTXT as it was, and
        /// VerificarMD5WithTXT then creates a new one. Exceptions are rethrown as a new Exception
        /// carrying the full text.
        /// </summary>
        private bool GetControleProdutos(string sPath, ref TXTProdutos oTXT)
        {
            bool bRetorno = false;
            string sJSON;
            try
            {
                sPath = Path.Combine(sPath, enumERPParceiros.Nexus.ToString() + "_Produtos.txt");
                if (File.Exists(sPath))
                {
                    sJSON = File.ReadAllText(sPath);
                    oTXT = oXMLJSON.GerarJSonToClass<TXTProdutos>(sJSON);
                    if (oTXT != null) oTXT.Produtos.ForEach(delegate(TXTProdutos.Produto oItem)
                    {
                        if (oItem.status != "E")
                        {
                            oItem.status = "E";
                        }
                    });
                    else
                        File.Delete(sPath);
                    bRetorno = oTXT != null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.ToString());
            }

            return bRetorno;
        }

        #endregion

        #region PutControleProdutos

        /// <summary>
        /// Drops entries still marked "E" and writes the rest as JSON. When nothing remains, or
        /// serialization is empty, the file on disk is left as it was and false is returned.
        /// </summary>
        private bool PutControleProdutos(string sPath, TXTProdutos oTXT)
        {
            bool bRetorno = false;
            string sJSON;
            try
            {
                sPath = Path.Combine(sPath, enumERPParceiros.Nexus.ToString() + "_Produtos.txt");
                if (oTXT != null) oTXT.Produtos.RemoveAll(oItem => oItem.status == "E");
                if (oTXT != null && oTXT.Produtos != null && oTXT.Produtos.Count > 0)
                {
                    sJSON = oXMLJSON.GerarClassToJSON<TXTProdutos>(oTXT);
                    if (sJSON != string.Empty)
                    {
                        File.WriteAllText(sPath, sJSON);
                        bRetorno = true;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.ToString());
            }

            return bRetorno;
        }

        #endregion

        #region Subir Vendas

        /// <summary>
        /// Sales task. It finds this store's row, reads the processing day from the INI and loads
        /// that day's sales. Each sale not yet marked "S" is sent with its returns, and the marker
        /// is written. When the processing day is behind the billing day,
        /// VerificarDataProcessamento may move it forward.
        /// </summary>
        private void Subir_Vendas()
        {
            try
            {
                if (ConectarNexus() && ConectarKuiper(TipoConexao.Upload))
                {
                    onDisplayLogTarefa(enumERPParceiros.Nexus, "Verificando Dados Loja", sSubItem, "");
                    onDisplayListViewMensagem("M", sItem, sSubItem, "Verificando Dados Loja");
                    DataTable odtDadosLoja = oConexao.GetInfoLoja();
                    DataRow[] orwDadosLoja = null;
                    DataTable odtVendas;
                    DataRowCollection odrVendas;
                    DataRow[] orwVendaProdutos;
                    DataRow[] orwDevolucao;

                    if (odtDadosLoja == null || !(odtDadosLoja.Rows.Count > 0))
                    {
                        throw new Exception("Dados Loja Invalido !");
                    }

                    // The store is selected by the connection's contract code, quoted by
                    // objSTR.QuotedStr. A missing store throws, and the catch logs it.
                    orwDadosLoja = odtDadosLoja.Select("cod_loja = " + objSTR.QuotedStr(oConexao.oDadosBanco.sContrato, true));
                    if (orwDadosLoja == null || !(orwDadosLoja.Count() > 0))
                    {
                        throw new Exception("Loja Nao Localizada !");
                    }

                    // The billing day's date part is the starting value for the INI "Data" key,
                    // read through VarInis in "RW" mode. The value that comes back is the day that
                    // gets processed.
                    string sDatProcessar = objDATA.DToST((DateTime)orwDadosLoja[0]["dta_faturamento"], false);
                    string sDataFaturamento = sDatProcessar;
                    sDatProcessar = objSTR.RetString(sDatProcessar, " ", 1);

                    objINI.VarInis(sItem + "_" + sSubItem + "_Geral", "Data", ref sDatProcessar, sINIIntegracao, "RW");

                    onDisplayLogTarefa(enumERPParceiros.Nexus, "Verificando Vendas (" + objDATA.SToC(sDatProcessar) + ")",
                        sSubItem, "");
                    onDisplayListViewMensagem("M", sItem, sSubItem,
                        "Verificando Vendas (" + objDATA.SToC(sDatProcessar) + ")");
                    // Covers the whole processing day, from 00:00:00 to 23:59:59.
                    odtVendas = oConexao.GetVendas(sDatProcessar + " 00:00:00", sDatProcessar + " 23:59:59");
                    if (odtVendas != null && odtVendas.Rows.Count > 0)
                    {
                        String sTime;
                        bool bEnviadonexus;
                        int nTotal;
                        nTotal = odtVendas.Rows.Count;
                        onDisplayLogTarefa(enumERPParceiros.Nexus, nTotal.ToString(), sSubItem, "");
                        onDisplayListViewMensagem("M", sItem, sSubItem, nTotal.ToString());
                        Thread.Sleep(100);
                        for (int i = 0; !(i > nTotal - 1); i++)
                        {
                            if (!Continue())
                            {
                                break;
                            }

                            String sDataVenda = objDATA.DToST((DateTime)odtVendas.Rows[i]["dta_hra_venda"], false);
                            String sVendas = odtVendas.Rows[i]["nro_venda"].ToString();
                            // The INI key is sale number, time without colons and status. A sale
                            // that changes status, for example a later cancellation, gets a new
                            // key and is sent again.
                            String sTimeVenda = objSTR.RetString(sDataVenda, " ", 2).Replace(":", "").Trim();
                            sTime = "N";
                            objINI.VarInis(sItem + "_" + sSubItem + "_" + sDatProcessar,
                                sVendas + "_" + sTimeVenda + "_" + odtVendas.Rows[i]["sts_venda"].ToString(), ref sTime,
                                sINIIntegracao, "R");
                            Thread.Sleep(100);
                            // Only sales not yet confirmed are handled. A "N" marker from an
                            // earlier failure is retried on every pass.
                            if (sTime != "S")
                            {
                                onDisplayLogTarefa(enumERPParceiros.Nexus, sVendas, sSubItem, "");
                                onDisplayListViewMensagem("M", sItem, sSubItem,
                                    sVendas + " (" + (i + 1).ToString() + " / " + nTotal.ToString() + ")");
                                bEnviadonexus = false;

                                orwVendaProdutos = null;
                                orwDevolucao = null;
                                odrVendas = null;

                                // Returns the sale's items and also fills orwDevolucao with its
                                // returned items.
                                orwVendaProdutos = oConexao.GetVendaProdutos(sDataVenda, sVendas, ref orwDevolucao);
                                if (!Continue())
                                {
                                    break;
                                }

                                if (orwVendaProdutos != null && orwVendaProdutos.Count() > 0)
                                {
                                    odrVendas = oConexao.GetVendaPagamentos(sDataVenda, sVendas);
                                    if (odrVendas == null || odrVendas.Count < 1)
                                        onDisplayLogTarefa(enumERPParceiros.Nexus, "Nao foi Possivel Localizar Pagamentos",
                                            sSubItem, "");
                                }
                                else
                                    onDisplayLogTarefa(enumERPParceiros.Nexus, "Nao foi Possivel Localizar Itens", sSubItem,
                                        "");

                                // A sale is sent only with both items and payments; otherwise it
                                // is logged and marked "N".
                                if (orwVendaProdutos != null && orwVendaProdutos.Count() > 0 && odrVendas != null &&
                                    odrVendas.Count > 0)
                                {
                                    if (!Continue())
                                    {
                                        break;
                                    }

                                    // The return is sent only after the sale was accepted, and its
                                    // result replaces the flag, so a failed return leaves the sale
                                    // marked "N".
                                    bEnviadonexus = EnviarVendas("V", orwDadosLoja[0], odtVendas.Rows[i],
                                        orwVendaProdutos, odrVendas.Cast<DataRow>().ToArray());

                                    if (bEnviadonexus && orwDevolucao != null && orwDevolucao.Count() > 0)
                                    {
                                        bEnviadonexus = EnviarVendas("T", orwDadosLoja[0], odtVendas.Rows[i],
                                            orwDevolucao, null);
                                    }
                                }

                                // Written even after a failed send, so VerificarDataProcessamento
                                // sees an unconfirmed sale and keeps the day.
                                sTime = bEnviadonexus ? "S" : "N";
                                objINI.VarInis(sItem + "_" + sSubItem + "_" + sDatProcessar,
                                    sVendas + "_" + sTimeVenda + "_" + odtVendas.Rows[i]["sts_venda"].ToString(), ref sTime,
                                    sINIIntegracao, "W");
                            }
                        }
                    }

                    Thread.Sleep(100);
                    // The day can only advance when it differs from the billing day and no stop
                    // was requested.
                    if (sDatProcessar != objSTR.RetString(sDataFaturamento, " ", 1) && Continue())
                    {
                        VerificarDataProcessamento(sDatProcessar, sDataFaturamento);
                        Thread.Sleep(100);
                    }

                    onDisplayListViewMensagem("M", sItem, sSubItem, "");
                }
            }
            catch (Exception ex)
            {
                onDisplayLogTarefa(enumERPParceiros.Nexus, ex.ToString(), sSubItem, "");
                onDisplayListViewMensagem("M", sItem, sSubItem, ex.Message);
                Thread.Sleep(500);
            }
            finally
            {
                if (oConexaoNexus != null) oConexaoNexus.DesconectarNexus();
                if (oConexao != null) oConexao.DesConectar();
                onDisplayLogTarefa(enumERPParceiros.Nexus, "", sSubItem, "");
            }
        }

        #endregion

        #region VerificarDataProcessamento

        /// <summary>
        /// Moves the processing day forward when every sale key of that day is marked "S", or when
        /// the day has no keys at all. It deletes the day's section and stores the next day, but
        /// never later than the billing day. With day 10 and billing day 15 it stores 11; with day
        /// 10 and billing day 11 it stores 11.
        /// </summary>
        private void VerificarDataProcessamento(string sDtaProcessamento, string sDtaFaturamento)
        {
            string[] sVetor = null;
            string sValue;
            bool bVerificar = true;

            sValue = "";
            objINI.VarInis(sItem + "_" + sSubItem + "_" + sDtaProcessamento, null, ref sValue, sINIIntegracao, "R");
            // The value read with a null key is split on '\0', and each piece is then used as a
            // key name of this day's section.
            if (sValue != string.Empty) sVetor = sValue.Split('\0');

            if (sVetor != null && sVetor.Count() > 0)
            {
                foreach (string t in sVetor)
                {
                    if (t != string.Empty)
                    {
                        sValue = "";
                        objINI.VarInis(sItem + "_" + sSubItem + "_" + sDtaProcessamento, t, ref sValue, sINIIntegracao,
                            "R");
                        // One unconfirmed sale is enough to keep the current day.
                        if (sValue != "S")
                        {
                            bVerificar = false;
                            break;
                        }
                    }
                }
            }

            if (bVerificar)
            {
                objINI.DelSecao(sItem + "_" + sSubItem + "_" + sDtaProcessamento, sINIIntegracao);
                // Next calendar day, converted through objDATA.
                sDtaProcessamento = objDATA.DToS(objDATA.SToD(sDtaProcessamento).AddDays(1));
                sDtaFaturamento = objSTR.RetString(sDtaFaturamento, " ", 1);
                // The smaller of the next day and the billing day's date part is the one written
                // back as the new "Data".
                if (objDATA.SToD(sDtaProcessamento) < objDATA.SToD(sDtaFaturamento))
                {
                    sDtaFaturamento = sDtaProcessamento;
                }

                objINI.VarInis(sItem + "_" + sSubItem + "_Geral", "Data", ref sDtaFaturamento, sINIIntegracao, "W");
            }
        }

        #endregion

        #region VerificarMD5WithTXT

        /// <summary>
        /// Returns true when the product already has an entry whose hash equals the hash of its
        /// current fields, meaning it can be skipped. A found entry gets status "A" and the new
        /// hash, so a changed product is not sent again next run. A new product is added with
        /// status "I" and returns false. A null oTXT is created first.
        /// </summary>
        private bool VerificarMD5WithTXT(ref TXTProdutos oTXT, DataRow odrProdutos)
        {
            bool bRetorno = false;
            string sMD5;
            int nIndex;
            try
            {
                nIndex = -1;

                // The hash covers code, status, texts, unit, stock, packaging and both prices,
                // concatenated with no separator. A change in any of them makes the product count
                // as changed.
                sMD5 = ThreadIntegracoes.CreateMD5(
                    odrProdutos["cod_produto"].ToString() +
                    odrProdutos["status_produto"].ToString() +
                    odrProdutos["dsc_produto"].ToString() +
                    odrProdutos["dsc_tecnico"].ToString() +
                    odrProdutos["dsc_linha_produto"].ToString() +
                    odrProdutos["dsc_atributo_1"].ToString() +
                    odrProdutos["dsc_atributo_2"].ToString() +
                    odrProdutos["dsc_unidade"].ToString() +
                    odrProdutos["qta_estoque"].ToString() +
                    odrProdutos["qta_embalagem"].ToString() +
                    odrProdutos["valor_venda"].ToString() +
                    odrProdutos["valor_compra"].ToString());

                if (oTXT != null)
                {
                    // Matches the saved EAN against COD_PRODUTO with an exact, case-sensitive
                    // string comparison.
                    nIndex = oTXT.Produtos.FindIndex(oItem => oItem.EAN == odrProdutos["COD_PRODUTO"].ToString());
                    if (nIndex > -1)
                    {
                        bRetorno = sMD5 == oTXT.Produtos[nIndex].MD5;
                        oTXT.Produtos[nIndex].status = "A";
                        oTXT.Produtos[nIndex].MD5 = sMD5;
                    }
                }
                else
                {
                    oTXT = new TXTProdutos();
                    oTXT.Produtos = new List<TXTProdutos.Produto>();
                }

                // Covers both a new control object and a product not yet saved.
                if (nIndex < 0)
                {
                    oTXT.Produtos.Add(new TXTProdutos.Produto(odrProdutos["COD_PRODUTO"].ToString(), sMD5, "I"));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.ToString());
            }

            return bRetorno;
        }

        #endregion

        #endregion
    }
}
