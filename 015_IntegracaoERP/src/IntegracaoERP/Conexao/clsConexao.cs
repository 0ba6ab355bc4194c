/*
 * Keeps one SQL Server connection and one command object, which every method in the class shares,
 * and uses them to load connection settings from a config file, open the connection, run selects
 * and run batched statements. A successful Conectar (the plain one or the form-aware async one)
 * has to come first: it fills oDadosBanco through GetDadosBanco and attaches oCommand to the open
 * oConnection. The Get* and Put* methods then build SQL text, from clsComandos templates or DTO
 * batch builders, and pass it to ExecSelectAsync, ExecSelect or ExecInput. ExecSelectAsync runs
 * the fill on a worker thread while the calling thread polls, so CancelExecSQL, called from
 * another thread, can stop it. Integration partner settings are stored as section/key/value rows
 * and folded into one IntegracoesCadastradas per partner.
 */
using Auxiliares;
using IntegracaoERP.Comandos;
using clsIntegracaoERP;
using Npgsql;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using static Auxiliares.Publicas;

namespace IntegracaoERP.Conexao
{
    public class clsConexao
    {
        private enum Status
        {
            CancelingExec = 0,
            CanceledExec = 1,
            ConnectionClosing = 2,
            ConnectionClosed = 3,
            None = 4
        }

        #region Propriedades Privadas
        /// <summary>
        /// Every execution method rewrites CommandText and Parameters on this one command, so
        /// statements on it run one at a time.
        /// </summary>
        private SqlCommand oCommand = null;
        private SqlConnection oConnection = null;

        private CancellationTokenSource tokenConnection = null;
        /// <summary>
        /// Created by ExecSelectAsync for the length of one select, then disposed and set back to
        /// null in its finally block; CancelExecSQL reads it to cancel that select.
        /// </summary>
        private CancellationTokenSource tokenConnectionExec = null;

        /// <summary>
        /// The connection type of the last successful Conectar. The next call compares against it
        /// to decide whether the open connection must be closed first.
        /// </summary>
        private Auxiliar.TipoConexao enumConectarEm = Auxiliar.TipoConexao.Local;
        /// <summary>
        /// Resolved against the process's current directory when the object is built, so the config
        /// file that is read depends on where the program was started.
        /// </summary>
        private String sFileConexao = Path.Combine(Environment.CurrentDirectory, "dados.cfg");
        #endregion

        #region Propriedades Públicas
        /// <summary>
        /// While this is true, the polling loops in both Conectar overloads close the connection on
        /// every tick. Conectar resets it to false before each open attempt, and DesConectar resets
        /// it too.
        /// </summary>
        public Boolean AbortConnection = false;
        /// <summary>
        /// Set by GetDadosBanco to the section that matches the requested type, or to null when
        /// that section is missing or reading fails. The query and write methods read sContrato and
        /// iTimeOutComando from it, so they depend on a successful Conectar.
        /// </summary>
        public DadosBanco oDadosBanco = null;
        #endregion

        #region Propriedade Internas
        /// <summary>
        /// False while ExecSelectAsync is running a fill and true once its finally block has run;
        /// CancelExecSQL waits on it.
        /// </summary>
        private Boolean AbortExecSQL = false;
        #endregion

        #region Construtor
        /// <summary>
        /// Creates the connection and command without a connection string; nothing is opened until
        /// Conectar builds the string from the config file.
        /// </summary>
        public clsConexao()
        {
            oConnection = new SqlConnection();
            oCommand = new SqlCommand();

            tokenConnection = null;
            tokenConnectionExec = null;
            AbortConnection = false;
            AbortExecSQL = false;
        }
        #endregion

        /// <summary>
        /// Asks the select running in ExecSelectAsync to stop. It then blocks the calling thread in
        /// 100 ms steps until that select's finally block sets AbortExecSQL, the token field
        /// becomes null, or the connection is no longer open. It has to run on a different thread
        /// from the select, because that thread is busy in its own polling loop.
        /// </summary>
        public void CancelExecSQL()
        {
            // The field is copied to a local first because ExecSelectAsync's finally block can
            // dispose it and set it to null at any moment. The swallowed ObjectDisposedException
            // covers a source that was disposed but not yet cleared.
            CancellationTokenSource tokenExec = tokenConnectionExec;
            if (tokenExec != null)
            {
                try { tokenExec.Cancel(); }
                catch (ObjectDisposedException) { }
            }

            while ((!AbortExecSQL && (tokenConnectionExec != null && oCommand != null && oConnection != null && oConnection.State == ConnectionState.Open)))
                System.Threading.Thread.Sleep(100);

            // Setting the flag here makes a second call, with no new select started in between,
            // fall straight through the wait.
            AbortExecSQL = true;
        }

        /// <summary>
        /// Stops a connection attempt. When tokenConnection is null, as the constructor leaves it,
        /// the wait loop ends at once, and AbortConnection turns true. The polling loop in Conectar
        /// sees that on its next 100 ms tick and closes the connection.
        /// </summary>
        public void CloseConnection()
        {
            if (tokenConnection != null)
                tokenConnection.Cancel();

            while ((!AbortConnection && (tokenConnection != null && oConnection != null && oConnection.State == ConnectionState.Open)))
                System.Threading.Thread.Sleep(100);

            AbortConnection = true;
        }

        #region Conectar
        /// <summary>
        /// Loads the settings for the requested type, checks them, reopens only when needed and
        /// returns true. Every failure comes back as an exception, because a closed connection at
        /// the end is turned into a throw instead of a false result.
        /// </summary>
        public Boolean Conectar(Auxiliar.TipoConexao enumConectarEm)
        {
            Boolean bResult = false;

            try
            {
                // Besides setting oDadosBanco, this reports whether both config sections name the
                // same server and database.
                var bMesmoBanco = GetDadosBanco(enumConectarEm);
                if (oDadosBanco == null) throw new Exception("Banco de Dados não Configurado !");
                if (String.IsNullOrEmpty(oDadosBanco.sContrato)) throw new Exception("Contrato da Loja não Configurado !");
                // The connection is closed only when the type changes and the two sections point
                // at different server/database pairs. Example: the connection is open as Local,
                // the other type is requested and both sections share IP and Banco, so bMesmoBanco
                // is true, the open connection is kept and only enumConectarEm changes.
                if (this.enumConectarEm != enumConectarEm && !bMesmoBanco)
                {
                    oCommand.Connection = null;
                    oConnection.Close();
                }

                // A connection that is already open is reused without rebuilding its string, so
                // settings changed in the file take effect only after the connection has been
                // closed.
                if (oConnection.State != ConnectionState.Open)
                {
                    AbortConnection = false;
                    // CONNECT TIMEOUT comes from TimeConexao in seconds (30 when blank), and
                    // MultipleActiveResultSets is switched on in the string.
                    oConnection.ConnectionString = "DATA SOURCE=" + oDadosBanco.sIp + ";User ID=" + oDadosBanco.sUsuario + ";Password=" + oDadosBanco.sSenha +
                                                   ";Initial Catalog=" + oDadosBanco.sBanco + ";INTEGRATED SECURITY=false;CONNECT TIMEOUT=" + oDadosBanco.iTimeOutConexao.ToString() +
                                                   ";USER INSTANCE=false;MultipleActiveResultSets=true;";

                    // OpenAsync is polled every 100 ms instead of awaited, so the loop can react
                    // to AbortConnection set from another thread. IsCompleted is also true for
                    // faulted and canceled tasks, so the loop ends when the task finishes in any
                    // way.
                    Task connectionTask = oConnection.OpenAsync();
                    while (!connectionTask.IsCompleted && !connectionTask.IsFaulted && !connectionTask.IsCanceled) 
                    {
                        Thread.Sleep(100);
                        if (AbortConnection)
                        {
                            oConnection.Close();
                        }
                    }
                    // Only the message of the first inner exception is rethrown, as a plain
                    // Exception. If the task ended with no exception, the State check below
                    // decides the outcome.
                    if (connectionTask != null && connectionTask.Exception != null && connectionTask.Exception.InnerException != null)
                        throw new System.Exception(connectionTask.Exception.InnerException.Message);

                    oCommand.Connection = oConnection;
                }
                
                // This check catches opens that ended without an exception but left the connection
                // closed, for example after an abort.
                bResult = (oConnection.State == ConnectionState.Open);
                if (!bResult) {
                    throw new Exception("Erro ao Conectar no Banco de Dados");
                }
            }
            catch (Exception ex)
            {
                bResult = false;
                throw ex;
            }
            finally
            {
                // The type is recorded only on success, so a failed attempt leaves the previous
                // type in place for the next comparison.
                if (bResult) this.enumConectarEm = enumConectarEm;
            }

            return bResult;
        }
        
        /// <summary>
        /// Follows the same steps as the synchronous overload, but keeps a clsMensagem status
        /// window on screen while connecting. The polling loop uses Thread.Sleep, so the calling
        /// thread is held during the open. The await Task.Delay(50) is the only point before the
        /// loop where the method yields.
        /// </summary>
        public async Task<Boolean> Conectar(Form wTela, Auxiliar.TipoConexao enumConectarEm)
        {
            clsMensagem oMSG = null;
            Boolean bResult = false;

            try
            {
                oMSG = new clsMensagem();
                oMSG.Mensagem("Conectando ao Banco de Dados !", 0, null);
                await Task.Delay(50);
                Boolean bMesmoBanco = GetDadosBanco(enumConectarEm);
                if (oDadosBanco == null) throw new Exception("Banco de Dados não Configurado !");
                if (String.IsNullOrEmpty(oDadosBanco.sContrato)) throw new Exception("Contrato da Loja não Configurado !");

                if (this.enumConectarEm != enumConectarEm && !bMesmoBanco)
                {
                    oCommand.Connection = null;
                    oConnection.Close();
                }

                if (oConnection.State != ConnectionState.Open)
                {
                    // Measures how long the open has taken. It is set to null after the
                    // slow-connection notice, so that notice appears at most once per attempt.
                    Stopwatch swTimer = new Stopwatch();

                    AbortConnection = false;
                    oConnection.ConnectionString = "DATA SOURCE=" + oDadosBanco.sIp + ";User ID=" + oDadosBanco.sUsuario + ";Password=" + oDadosBanco.sSenha +
                                                   ";Initial Catalog=" + oDadosBanco.sBanco + ";INTEGRATED SECURITY=false;CONNECT TIMEOUT=" + oDadosBanco.iTimeOutConexao.ToString() +
                                                   ";USER INSTANCE=false;MultipleActiveResultSets=true;";
                    swTimer.Start();
                    Task cnxTask = oConnection.OpenAsync();
                    while (!cnxTask.IsCompleted && !cnxTask.IsFaulted && !cnxTask.IsCanceled)
                    {
                        Thread.Sleep(100);
                        if (AbortConnection)
                        {
                            oConnection.Close();
                        }
                        else if (swTimer != null && swTimer.ElapsedMilliseconds > 5000)
                        {
                            // Example: an open that takes 7 seconds shows the notice on the first
                            // tick past 5000 ms, and on later ticks the null stopwatch skips this
                            // branch.
                            swTimer = null;
                            oMSG.Display("Conexão a " + oDadosBanco.sIp + ", Lenta !" + "\n" + "Aguarde...");
                        }
                    }
                    // Rethrows only the inner exception's message as a plain Exception, the same
                    // as the synchronous overload.
                    if (cnxTask != null && cnxTask.Exception != null && cnxTask.Exception.InnerException != null) throw new Exception(cnxTask.Exception.InnerException.Message);

                    oCommand.Connection = oConnection;
                }

                bResult = oConnection.State == ConnectionState.Open;
                if (!bResult)
                {
                    throw new Exception("Erro ao Conectar no Banco de Dados");
                }
            }
            catch (Exception)
            {
                bResult = false;
                // The original exception object is passed on unchanged after bResult is cleared
                // for the finally block.
                throw;
            }
            finally
            {
                if (bResult) this.enumConectarEm = enumConectarEm;
                // The message window is released and its task awaited before the result or
                // exception reaches the caller, so no status window is left on screen.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

            return bResult;
        }
        #endregion

        /// <summary>
        /// Reports true whenever the connection is not open, and also when reading its state
        /// throws, because the result starts out as true.
        /// </summary>
        public bool BancoOffLine()
        {
            bool bOffLine = true;
            try
            {
                bOffLine = oConnection.State != ConnectionState.Open;
            }
            catch (Exception)
            {
                ;
            }
            return bOffLine;
        }

        /// <summary>
        /// Detaches the command before closing. oDadosBanco and enumConectarEm are kept, so a later
        /// Conectar rebuilds the connection string from the file and reopens.
        /// </summary>
        public void DesConectar()
        {
            oCommand.Connection = null;
            oConnection.Close();
            AbortConnection = false;
        }

        #region ExecSelect
        /// <summary>
        /// Fills a table on the calling thread with no token, so CancelExecSQL cannot stop it.
        /// Parameters are cleared because the shared command may still hold some from earlier use.
        /// The timeout comes from the Time-Out setting, 90 seconds when blank.
        /// </summary>
        public DataTable ExecSelect(String sSQL)
        {
            SqlDataAdapter daSelect = null;
            DataTable dtResult = null;
            try
            {
                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                oCommand.CommandTimeout = oDadosBanco.iTimeOutComando;

                daSelect = new SqlDataAdapter(oCommand);
                dtResult = new DataTable();
                daSelect.Fill(dtResult);
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                // Only the adapter is disposed; the command and connection stay open for the next
                // call.
                if (daSelect != null) daSelect.Dispose();
            }
            return dtResult;
        }

        /// <summary>
        /// Despite its name, this returns a DataTable synchronously. Fill runs on a thread-pool
        /// task while this thread polls every 100 ms. A canceled select returns null, a finished
        /// one returns the table, and a failed fill throws.
        /// </summary>
        public DataTable ExecSelectAsync(String sSQL)
        {
            SqlDataAdapter daSelect = null;
            DataTable dtResult = null;
            Task oTaskExec;
            try
            {
                // Marks a select as running, which keeps CancelExecSQL waiting until the finally
                // block below runs.
                AbortExecSQL = false;

                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                oCommand.CommandTimeout = oDadosBanco.iTimeOutComando;

                daSelect = new SqlDataAdapter(oCommand);
                dtResult = new DataTable();

                // A new source is made for each call, and it sits in a single field, so only one
                // running select can be canceled at a time.
                tokenConnectionExec = new CancellationTokenSource();
                // The token passed to Task.Run only keeps the task from starting if it was already
                // canceled; a fill that is under way is stopped by oCommand.Cancel in the catch
                // below.
                oTaskExec = Task.Run(() => {
                                                daSelect.Fill(dtResult);
                                            }, tokenConnectionExec.Token);
                try
                {
                    while (!oTaskExec.IsCompleted && !oTaskExec.IsFaulted && !oTaskExec.IsCanceled)
                    {
                        System.Threading.Thread.Sleep(100);
                        // When CancelExecSQL cancels the source, this throws
                        // OperationCanceledException into the inner catch on the next tick.
                        tokenConnectionExec.Token.ThrowIfCancellationRequested();
                    }
                }
                catch (Exception)
                {
                    // The server-side command is canceled, and the worker is waited on, with its
                    // error ignored, so the fill has ended before the adapter is disposed. The
                    // method returns null, and the finally block still runs.
                    oCommand.Cancel();
                    try { oTaskExec.Wait(); } catch (Exception) { }
                    return null;
                }
                // A faulted fill rethrows its real exception, which the outer catch then handles.
                if (oTaskExec.IsFaulted) throw oTaskExec.Exception.InnerException;
            }
            catch (Exception e)
            {
                dtResult = null;
                // An exception with an inner exception is replaced by a new Exception that carries
                // only the inner message; others are rethrown as they are.
                if (e != null && e.InnerException != null) throw new System.Exception(e.InnerException.Message);
                throw e;
            }
            finally
            {
                // The token is disposed and cleared before AbortExecSQL turns true, and that flag
                // ends the wait in CancelExecSQL.
                if (tokenConnectionExec != null) { tokenConnectionExec.Dispose(); tokenConnectionExec = null; }
                AbortExecSQL = true;

                if (daSelect != null) daSelect.Dispose();
            }
            return dtResult;
        }
        #endregion

        #region Exec Input
        /// <summary>
        /// Runs the whole text as one ExecuteNonQuery on the shared command and returns true only
        /// when the reported row count is above zero, so a statement that touches no rows gives
        /// false instead of throwing. CommandTimeout is not set here, so whatever a previous select
        /// left on the command applies.
        /// </summary>
        public bool ExecInput(String sSQL)
        {
            bool bResult = false;

            try
            {
                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                int iNroLinhasAfetadas = oCommand.ExecuteNonQuery();
                bResult = (iNroLinhasAfetadas > 0);
            }
            catch (Exception e)
            {
                bResult = false;
                // An exception with an inner exception is replaced by one that carries only the
                // inner message.
                if (e != null && e.InnerException != null) throw new System.Exception(e.InnerException.Message);
                throw e;
            }
            finally
            {
            }
            return bResult;
        }

        /// <summary>
        /// As an async void method it returns to the caller at the first await and gives the caller
        /// nothing to wait on. CommandText stays set to sSQL on the shared command while the
        /// statement runs.
        /// </summary>
        public async void ExecInputAsync(String sSQL)
        {
            try
            {
                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                
                await oCommand.ExecuteNonQueryAsync().ConfigureAwait(false);
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
            }
        }
        #endregion

        #region FUNCOES DE LEITURA INICIAL
        /// <summary>
        /// Reads both config sections, keeping a section only when its IP value is not blank. IP,
        /// Senha, User, Banco and Porta go through objAUX.Cript with 'X'; the timeouts and the
        /// contract are used as read. Local picks the first section, any other type picks the
        /// second. The method returns whether both sections exist with the same IP and database,
        /// ignoring case.
        /// </summary>
        private bool GetDadosBanco(Auxiliar.TipoConexao penumConectarEm)
        {
            DadosBanco oDadosBancoShop = null, oDadosBancoWeb = null;
            bool bMesmoBanco = false;
            // The section order matters: the first name fills the Local slot, and the name check
            // below sends every other section to the second slot.
            String[] sSecao = { "IXROVEL", "Online" };
            string sValor = "";

            try
            {
                foreach (string sBanco in sSecao)
                {
                    sValor = "";
                    objINI.VarInis(sBanco, "IP", ref sValor, sFileConexao, "R");
                    // A section with a blank IP is skipped whole, so its other keys are never read
                    // and its slot stays null.
                    if (sValor != string.Empty) sValor = objAUX.Cript(sValor, 'X').Trim();
                    if (sValor != string.Empty)
                    {
                        // This local variable shadows the field of the same name; the field is
                        // assigned only after the loop.
                        var oDadosBanco = new DadosBanco();
                        oDadosBanco.sIp = sValor;
                        sValor = "";
                        objINI.VarInis(sBanco, "Senha", ref sValor, sFileConexao, "R");
                        if (sValor != string.Empty) sValor = objAUX.Cript(sValor, 'X').Trim();
                        oDadosBanco.sSenha = sValor;

                        sValor = "";
                        objINI.VarInis(sBanco, "User", ref sValor, sFileConexao, "R");
                        if (sValor != string.Empty) sValor = objAUX.Cript(sValor, 'X').Trim();
                        oDadosBanco.sUsuario = sValor;

                        sValor = "";
                        objINI.VarInis(sBanco, "Banco", ref sValor, sFileConexao, "R");
                        if (sValor != string.Empty) sValor = objAUX.Cript(sValor, 'X').Trim();
                        oDadosBanco.sBanco = sValor;

                        sValor = "";
                        objINI.VarInis(sBanco, "Porta", ref sValor, sFileConexao, "R");
                        if (sValor != string.Empty) sValor = objAUX.Cript(sValor, 'X').Trim();
                        oDadosBanco.sPorta = sValor;

                        sValor = "";
                        objINI.VarInis(sBanco, "TimeConexao", ref sValor, sFileConexao, "R");
                        // A blank TimeConexao becomes 30. Text that is not a number makes
                        // int.Parse throw, the catch clears oDadosBanco, and Conectar fails.
                        if (sValor.Trim() == string.Empty) sValor = "30";
                        oDadosBanco.iTimeOutConexao = int.Parse(sValor.Trim());

                        sValor = "";
                        objINI.VarInis(sBanco, "Time-Out", ref sValor, sFileConexao, "R");
                        // A blank Time-Out becomes 90 seconds, which ExecSelect and
                        // ExecSelectAsync use as the command timeout.
                        if (sValor.Trim() == string.Empty) sValor = "90";
                        oDadosBanco.iTimeOutComando = int.Parse(sValor.Trim());
                        if (sBanco.ToUpper() == "IXROVEL")
                            oDadosBancoShop = oDadosBanco;
                        else
                            oDadosBancoWeb = oDadosBanco;
                    }
                }
                // A missing section for the requested type leaves the field null, which makes
                // Conectar throw "not configured".
                oDadosBanco = (penumConectarEm == Auxiliar.TipoConexao.Local ? oDadosBancoShop : oDadosBancoWeb);
                if ((oDadosBancoShop != null) && (oDadosBancoWeb != null))
                {
                    // The single & evaluates both comparisons. Example: IPs "SRV01" and "srv01"
                    // with the same Banco compare equal after ToLower, so the result is true.
                    bMesmoBanco = ((oDadosBancoShop.sIp.ToLower() == oDadosBancoWeb.sIp.ToLower())
                                    & (oDadosBancoShop.sBanco.ToLower() == oDadosBancoWeb.sBanco.ToLower()));
                }
                if (oDadosBanco != null)
                {
                    // The contract code is read from the Contrato section, key Loja, only when a
                    // section was selected, and it is kept without the Cript step.
                    sValor = "";
                    objINI.VarInis(INIsecao: "Contrato", INIchave: "Loja", INIvalor: ref sValor, FileName: sFileConexao, Acao: "R");
                    oDadosBanco.sContrato = sValor.Trim();
                }
            }
            catch (Exception)
            {
                // Clears the field on any error before rethrowing, so callers never keep half-read
                // settings.
                oDadosBanco = null;
                throw;
            }
            return bMesmoBanco;                
        }
        #endregion

        /// <summary>
        /// Substitutes the store contract into the template and runs it through the cancellable
        /// select, so the result is null if the select was canceled.
        /// </summary>
        public System.Data.DataTable GetInfoLoja()
        {
            DataTable dtResult = null;
            try
            {
                String sSQL = clsComandos.SelectInfoLoja();
                sSQL = sSQL.Parametro("codloja", oDadosBanco.sContrato);
                dtResult = ExecSelectAsync(sSQL);
            }
            catch (Exception e)
            {
                dtResult = null;
                // Throws the inner exception object itself when there is one. The Get and Put
                // methods below handle errors the same way.
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return dtResult;
        }

        /// <summary>
        /// Runs caller-supplied SQL through the cancellable path without any substitution.
        /// </summary>
        public System.Data.DataTable GetAll(string sSQL)
        {
            DataTable dtResult = null;
            try
            {
                dtResult = ExecSelectAsync(sSQL);
            }
            catch (Exception e)
            {
                dtResult = null;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return dtResult;
        }

        /// <summary>
        /// Folds configuration rows into one IntegracoesCadastradas per partner. The output is
        /// assigned only at the end, and stays null when the select was canceled or no row named a
        /// known partner.
        /// </summary>
        public void GetIntegracoesERP(ref List<IntegracoesCadastradas> oIntegracoesCadastradas, String sFiltroIntegracao)
        {
            try
            {
                String sSQL, sSecao, sChave, sValor, sDscIntegracao;
                int iRowIndex;

                List<IntegracoesCadastradas> oResult = null;
                sSQL = clsComandos.SelectConfiguracaoERPParceiros(oDadosBanco.sContrato, sFiltroIntegracao);
                DataTable dtConfiguracao = ExecSelectAsync(sSQL);
                if (dtConfiguracao != null && dtConfiguracao.Rows.Count > 0)
                {
                    foreach (DataRow row in dtConfiguracao.Rows)
                    {
                        iRowIndex = -1;
                        // A DBNull value is not null, so ?? leaves it alone, but its ToString
                        // gives an empty string, and rows with an empty section or key are
                        // skipped.
                        sSecao = (row["dsc_secao"] ?? "").ToString().Trim();
                        sChave = (row["dsc_chave"] ?? "").ToString().Trim();
                        if ((sChave != string.Empty) && (sSecao != string.Empty))
                        {
                            // PutIntegracoesERP writes sections as the partner name followed by
                            // "_Integracao_ERP"; the piece taken here is compared with the
                            // enumERPParceiros names.
                            sDscIntegracao = objSTR.RetString(sSecao, "_", 1).Trim();
                            sValor = (row["dsc_valor"] ?? "").ToString().Trim();
                            // Rows whose partner name is not a member of enumERPParceiros are
                            // ignored.
                            if (clsEnum.ToCodEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao) > -1)
                            {
                                // The first valid row creates the list and keeps index -1, so a
                                // new item is added. Later rows look the name up first. Example:
                                // rows for one partner with keys ATIVO then URL give item 0 on the
                                // first row and find item 0 on the second.
                                if (oResult == null) oResult = new List<IntegracoesCadastradas>();
                                else
                                    iRowIndex = oResult.FindIndex(delegate (IntegracoesCadastradas oItem)
                                    {
                                        return oItem.Descricao == sDscIntegracao;
                                    });

                                if (iRowIndex < 0)
                                {
                                    oResult.Add(new IntegracoesCadastradas());
                                    iRowIndex = oResult.Count() - 1;
                                }

                                oResult[iRowIndex].Descricao = sDscIntegracao;
                                // Codigo comes from the enum member's description.
                                oResult[iRowIndex].Codigo = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao));
                                // Keys are matched ignoring case, and unknown keys are dropped.
                                // The BD keys create the database settings object the first time
                                // one of them appears.
                                switch (sChave.ToUpper())
                                {
                                    case "ATIVO":
                                        oResult[iRowIndex].Ativo = sValor;
                                        break;
                                    case "PRODUTOS":
                                        oResult[iRowIndex].Produtos = sValor;
                                        break;
                                    case "VENDAS":
                                        oResult[iRowIndex].Vendas = sValor;
                                        break;
                                    case "TIMEOUTPRODUTOS":
                                        // A blank timeout becomes 0, while text that is not a
                                        // number makes Convert.ToInt32 throw FormatException.
                                        if (sValor == string.Empty) sValor = "0";
                                        oResult[iRowIndex].TimeOutProdutos = Convert.ToInt32(sValor);
                                        break;
                                    case "BDBANCO":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sBanco = sValor;
                                        break;
                                    case "BDHOST":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sHost = sValor;
                                        break;
                                    case "BDPORTA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sPorta = sValor;
                                        break;
                                    case "BDSCHEMA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sSchema = sValor;
                                        break;
                                    case "BDSENHA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sSenha = sValor;
                                        break;
                                    case "BDUSUARIO":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sUsuario = sValor;
                                        break;
                                    case "TIMEOUTVENDAS":
                                        if (sValor == string.Empty) sValor = "0";
                                        oResult[iRowIndex].TimeOutVendas = Convert.ToInt32(sValor);
                                        break;
                                    case "TOKEN":
                                        oResult[iRowIndex].Token = sValor;
                                        break;
                                    case "URL":
                                        oResult[iRowIndex].Url = sValor;
                                        break;
                                }
                            }
                        }
                    }
                }
                oIntegracoesCadastradas = oResult;
            }
            catch (Exception e)
            {
                throw (e);
            }
        }

        /// <summary>
        /// Returns the rows of the sale's payments, or null when none come back or the select was
        /// canceled. The sale number fills the nropagamento placeholder.
        /// </summary>
        public DataRowCollection GetVendaPagamentos(string sDtaHraVenda, string sNroVenda)
        {
            DataRowCollection oResult = null;

            try
            {
                String sSQL = clsComandos.SelectVendaPagamentos();
                sSQL = sSQL.Parametro("codloja", oDadosBanco.sContrato);
                sSQL = sSQL.Parametro("dtahramovimentacao", sDtaHraVenda);
                sSQL = sSQL.Parametro("nropagamento", sNroVenda);
                DataTable dtVendas = ExecSelectAsync(sSQL);
                if (dtVendas != null && dtVendas.Rows.Count > 0)
                    oResult = dtVendas.Rows;
            }
            catch (Exception e)
            {
                oResult = null;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return oResult;
        }

        /// <summary>
        /// Splits a sale's items on flg_troca: rows marked 'S' go to the ref array and the others
        /// are returned. The ref array is cleared first, so it is null when nothing is found.
        /// </summary>
        public DataRow[] GetVendaProdutos(String sDtaHraVenda, String sNroVenda, ref DataRow[] oVendaProdutosTroca)
        {
            DataRow[] oResult = null;
            oVendaProdutosTroca = null;

            try
            {
                String sSQL = clsComandos.SelectVendaProdutos();
                sSQL = sSQL.Parametro("codloja", oDadosBanco.sContrato);
                sSQL = sSQL.Parametro("dtamovimentacao", sDtaHraVenda);
                sSQL = sSQL.Parametro("nromovimentacao", sNroVenda);
                DataTable dtVendas = ExecSelectAsync(sSQL);
                if (dtVendas != null && dtVendas.Rows.Count > 0)
                {
                    oResult = dtVendas.Select("flg_troca <> 'S'");
                    oVendaProdutosTroca = dtVendas.Select("flg_troca = 'S'");
                }
            }
            catch (Exception e)
            {
                oResult = null;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return oResult;
        }
        /// <summary>
        /// The end of the range is handed to the template builder, and the start is substituted as
        /// dtahravenda.
        /// </summary>
        public System.Data.DataTable GetVendas(String sDtaHraVendaIni, String sDtaHraVendaFim)
        {
            DataTable dtResult = null;
            try
            {
                String sSQL = clsComandos.SelectVendas(sDtaHraVendaFim);
                sSQL = sSQL.Parametro("codloja", oDadosBanco.sContrato);
                sSQL = sSQL.Parametro("dtahravenda", sDtaHraVendaIni);
                dtResult = ExecSelectAsync(sSQL);
            }
            catch (Exception e)
            {
                dtResult = null;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return dtResult;
        }

        /// <summary>
        /// Returns true without touching the database when sbSQL is null; otherwise the result of
        /// ExecInput is returned.
        /// </summary>
        public bool PutProdutos(StringBuilder sbSQL)
        {
            Boolean bResult = true;
            try
            {
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// Builds one batch: a DECLARE header once, then one DTO-generated statement for each row
        /// with a non-empty name, and runs it with a single ExecInput. Both the trade name and the
        /// company name come from dsc_fantasia_fabricante. When no row qualifies it returns true
        /// without running anything.
        /// </summary>
        public bool PutFabricantes(System.Data.DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (System.Data.DataRow row in dtDados.Rows)
                {
                    if (row["dsc_fantasia_fabricante"].ToString() != string.Empty)
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                            // The variables are declared once at the top because T-SQL does not
                            // allow the same variable to be declared twice in one batch, while the
                            // statement below is appended once per row.
                            sbSQL.AppendLine("DECLARE @TESTE VARCHAR(7), @ICOUNT INT");
                        }
                        var oDTOFabricantes = new DTOFabricantes();
                        oDTOFabricantes.DSC_FANTASIA = row["dsc_fantasia_fabricante"].ToString();
                        oDTOFabricantes.DSC_RAZAO = row["dsc_fantasia_fabricante"].ToString();
                        sbSQL.AppendLine(oDTOFabricantes.SQL_AddParametrosEmLote(oDTOFabricantes.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// Works the same way as PutFabricantes, with a header for the first product attribute and
        /// rows with an empty dsc_atributo_1 skipped.
        /// </summary>
        public bool PutProdutosAtributo1(DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (DataRow row in dtDados.Rows)
                {
                    if (row["dsc_atributo_1"].ToString() != string.Empty)
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                            sbSQL.AppendLine("DECLARE @TESTE VARCHAR(5), @ICOUNT INT");
                        }
                        var oDTOProdutosAtributo1 = new DTOProdutosAtributo1();
                        oDTOProdutosAtributo1.DSC_ATRIBUTO_1 = row["dsc_atributo_1"].ToString();
                        sbSQL.AppendLine(oDTOProdutosAtributo1.SQL_AddParametrosEmLote(oDTOProdutosAtributo1.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// The same batch pattern for the second product attribute, keyed on dsc_atributo_2.
        /// </summary>
        public bool PutProdutosAtributo2(DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (DataRow row in dtDados.Rows)
                {
                    if (row["dsc_atributo_2"].ToString() != string.Empty)
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                            sbSQL.AppendLine("DECLARE @TESTE VARCHAR(5), @ICOUNT INT");
                        }
                        var oDTOProdutosAtributo2 = new DTOProdutosAtributo2();
                        oDTOProdutosAtributo2.DSC_ATRIBUTO_2 = row["dsc_atributo_2"].ToString();
                        sbSQL.AppendLine(oDTOProdutosAtributo2.SQL_AddParametrosEmLote(oDTOProdutosAtributo2.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// Takes a row array instead of a table. Rows with an empty alternative code or a product
        /// code longer than 14 characters are skipped. No DECLARE header is written, and the store
        /// code comes from the loaded contract.
        /// </summary>
        public bool PutProdutosCodigoAlternativo(DataRow[] drDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (DataRow row in drDados)
                {
                    if (row["cod_alternativo"].ToString() != string.Empty && (row["cod_produto"].ToString().Count() <= 14))
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                        }
                        var oDTOProdutosCodigoAlternativo = new DTOProdutosCodigoAlternativo();
                        oDTOProdutosCodigoAlternativo.COD_PRODUTO = row["cod_produto"].ToString();
                        oDTOProdutosCodigoAlternativo.COD_ALTERNATIVO = row["cod_alternativo"].ToString();
                        oDTOProdutosCodigoAlternativo.COD_LOJA = oDadosBanco.sContrato;
                        sbSQL.AppendLine(oDTOProdutosCodigoAlternativo.SQL_AddParametrosEmLote(oDTOProdutosCodigoAlternativo.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// The same batch pattern for product lines, keyed on dsc_linha_produto.
        /// </summary>
        public bool PutProdutosLinhas(DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (DataRow row in dtDados.Rows)
                {
                    if (row["dsc_linha_produto"].ToString() != string.Empty)
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                            sbSQL.AppendLine("DECLARE @TESTE VARCHAR(2), @ICOUNT INT");
                        }
                        var oDTOProdutosLinhas = new DTOProdutosLinhas();
                        oDTOProdutosLinhas.DSC_LINHA_PRODUTO = row["dsc_linha_produto"].ToString();
                        sbSQL.AppendLine(oDTOProdutosLinhas.SQL_AddParametrosEmLote(oDTOProdutosLinhas.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// Batches lot records, skipping rows with no lot number or a product code longer than 14
        /// characters. Status F becomes "A" and any other value "E". qta_lote is cast straight to
        /// decimal, so the column has to hold a decimal and not DBNull.
        /// </summary>
        public bool PutProdutosLotes(DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;
                DateTime dtaVencimento;

                foreach (DataRow row in dtDados.Rows)
                {
                    if (row["nro_lote"].ToString() != string.Empty && (row["cod_produto"].ToString().Count() <= 14))
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                        }
                        var oDTOProdutosCodigoAlternativo = new DTOProdutosLotes();
                        // The due date string gets " 00:00:00" appended, is parsed and is moved
                        // back exactly one year; DTA_FABRICACAO is derived from that, so every
                        // lot's fabrication date falls one year before its due date.
                        dtaVencimento = objDATA.SToDT(row["dta_vencimento"].ToString() + " 00:00:00").AddYears(-1);
                        oDTOProdutosCodigoAlternativo.NRO_LOTE = row["nro_lote"].ToString();
                        oDTOProdutosCodigoAlternativo.COD_LOJA = oDadosBanco.sContrato;
                        oDTOProdutosCodigoAlternativo.COD_PRODUTO = row["cod_produto"].ToString();
                        oDTOProdutosCodigoAlternativo.STATUS_LOTE = (row["status_produto"].ToString() == "F" ? "A" : "E");
                        oDTOProdutosCodigoAlternativo.DTA_VENCIMENTO = row["dta_vencimento"].ToString() + " 00:00:00";
                        oDTOProdutosCodigoAlternativo.DTA_FABRICACAO = objDATA.DToST(dtaVencimento, false);
                        oDTOProdutosCodigoAlternativo.QTA_LOTE = (decimal)row["qta_lote"];
                        // Lots written here carry an empty movement number.
                        oDTOProdutosCodigoAlternativo.NRO_MOVIMENTACAO = "";
                        sbSQL.AppendLine(oDTOProdutosCodigoAlternativo.SQL_AddParametrosEmLote(oDTOProdutosCodigoAlternativo.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        /// <summary>
        /// Batches unit records and needs both a code and a description on a row; otherwise the row
        /// is skipped. No DECLARE header is written.
        /// </summary>
        public bool PutProdutosUnidades(DataTable dtDados)
        {
            Boolean bResult = true;
            try
            {
                StringBuilder sbSQL = null;

                foreach (DataRow row in dtDados.Rows)
                {
                    if (row["cod_unidade"].ToString() != string.Empty && row["dsc_unidade"].ToString() != string.Empty)
                    {
                        if (sbSQL == null)
                        {
                            sbSQL = new StringBuilder();
                        }
                        var oDTOProdutosUnidades = new DTOProdutosUnidades();
                        oDTOProdutosUnidades.COD_UNIDADE = row["cod_unidade"].ToString();
                        oDTOProdutosUnidades.DSC_UNIDADE = row["dsc_unidade"].ToString();
                        sbSQL.AppendLine(oDTOProdutosUnidades.SQL_AddParametrosEmLote(oDTOProdutosUnidades.SQL_InsertUpdate()));
                    }
                }
                if (sbSQL != null && sbSQL.ToString() != null)
                {
                    bResult = ExecInput(sbSQL.ToString());
                }
            }
            catch (Exception e)
            {
                bResult = false;
                if (e.InnerException != null) throw e.InnerException;
                throw e;
            }
            return bResult;
        }

        #region Métodos - Configurações
        /// <summary>
        /// Performs the same folding as the ref overload, but without a partner filter and through
        /// ExecSelect, so CancelExecSQL cannot stop it. It returns the list, or null when no row
        /// names a known partner.
        /// </summary>
        public List<IntegracoesCadastradas> GetIntegracoesERP()
        {
            List<IntegracoesCadastradas> oResult = null;
            try
            {
                String sSQL, sSecao, sChave, sValor, sDscIntegracao;

                sSQL = clsComandos.SelectConfiguracaoERPParceiros(oDadosBanco.sContrato, null);
                DataTable dtConfiguracao = ExecSelect(sSQL);
                if (dtConfiguracao != null && dtConfiguracao.Rows.Count > 0)
                {
                    foreach (DataRow row in dtConfiguracao.Rows)
                    {
                        int iRowIndex = -1;
                        sSecao = (row["dsc_secao"] ?? "").ToString().Trim();
                        sChave = (row["dsc_chave"] ?? "").ToString().Trim();
                        if ((sChave != string.Empty) && (sSecao != string.Empty))
                        {
                            sDscIntegracao = objSTR.RetString(sSecao, "_", 1).Trim();
                            sValor = (row["dsc_valor"] ?? "").ToString().Trim();
                            if (clsEnum.ToCodEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao) > -1)
                            {
                                if (oResult == null) oResult = new List<IntegracoesCadastradas>();
                                else
                                    iRowIndex = oResult.FindIndex(delegate (IntegracoesCadastradas oItem)
                                    {
                                        return oItem.Descricao == sDscIntegracao;
                                    });

                                if (iRowIndex < 0)
                                {
                                    oResult.Add(new IntegracoesCadastradas());
                                    iRowIndex = oResult.Count() - 1;
                                }

                                oResult[iRowIndex].Descricao = sDscIntegracao;
                                oResult[iRowIndex].Codigo = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao));
                                switch (sChave.ToUpper())
                                {
                                    case "ATIVO":
                                        oResult[iRowIndex].Ativo = sValor;
                                        break;
                                    case "PRODUTOS":
                                        oResult[iRowIndex].Produtos = sValor;
                                        break;
                                    case "VENDAS":
                                        oResult[iRowIndex].Vendas = sValor;
                                        break;
                                    case "TIMEOUTPRODUTOS":
                                        if (sValor == string.Empty) sValor = "0";
                                        oResult[iRowIndex].TimeOutProdutos = Convert.ToInt32(sValor);
                                        break;
                                    case "BDBANCO":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sBanco = sValor;
                                        break;
                                    case "BDHOST":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sHost = sValor;
                                        break;
                                    case "BDPORTA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sPorta = sValor;
                                        break;
                                    case "BDSCHEMA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sSchema = sValor;
                                        break;
                                    case "BDSENHA":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sSenha = sValor;
                                        break;
                                    case "BDUSUARIO":
                                        if (oResult[iRowIndex].oDadosBancoIntegracoes == null) oResult[iRowIndex].oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                                        oResult[iRowIndex].oDadosBancoIntegracoes.sUsuario = sValor;
                                        break;
                                    case "TIMEOUTVENDAS":
                                        if (sValor == string.Empty) sValor = "0";
                                        oResult[iRowIndex].TimeOutVendas = Convert.ToInt32(sValor);
                                        break;
                                    case "TOKEN":
                                        oResult[iRowIndex].Token = sValor;
                                        break;
                                    case "URL":
                                        oResult[iRowIndex].Url = sValor;
                                        break;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                oResult = null;
                throw (e);
            }
            return oResult;
        }

        /// <summary>
        /// Turns every known partner into 13 configuration insert statements joined into one string
        /// and runs them with a single ExecInput. It returns true when the list had items and
        /// nothing threw; the row-count result of ExecInput is not used. A null or empty list
        /// returns false.
        /// </summary>
        public Boolean PutIntegracoesERP(List<IntegracoesCadastradas> oIntegracoesCadastradas)
        {
            Boolean bResult = false;
            try
            {
                if (oIntegracoesCadastradas != null && oIntegracoesCadastradas.Count > 0)
                {
                    String sSQL = ""; String sSecao = "";
                    foreach (IntegracoesCadastradas oInt in oIntegracoesCadastradas)
                    {
                        // Partners whose name is not a member of enumERPParceiros are skipped, so
                        // they add nothing to the SQL.
                        sSecao = oInt.Descricao.Trim();
                        if (clsEnum.ToCodEnumFromString<Publicas.enumERPParceiros>(sSecao) > -1)
                        {
                            // The suffix matches the section format that both GetIntegracoesERP
                            // overloads split when reading.
                            sSecao += "_Integracao_ERP";
                            // Each Parametro call runs over the whole accumulated string, so each
                            // key and value is substituted right after its template is appended,
                            // and the section-wide placeholders below are filled at the end of
                            // each partner before the next partner appends new ones.
                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "ATIVO");
                            sSQL = sSQL.Parametro("dscvalor", oInt.Ativo);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "PRODUTOS");
                            sSQL = sSQL.Parametro("dscvalor", oInt.Produtos);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "VENDAS");
                            sSQL = sSQL.Parametro("dscvalor", oInt.Vendas);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "TIMEOUTPRODUTOS");
                            sSQL = sSQL.Parametro("dscvalor", oInt.TimeOutProdutos.ToString());

                            // A missing database settings object is created here, so the BD keys
                            // are still written, with values from an empty settings object.
                            if (oInt.oDadosBancoIntegracoes == null) oInt.oDadosBancoIntegracoes = new DadosBancoIntegracoes();
                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDBANCO");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sBanco);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDHOST");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sHost);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDPORTA");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sPorta);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDSCHEMA");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sSchema);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDSENHA");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sSenha);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "BDUSUARIO");
                            sSQL = sSQL.Parametro("dscvalor", oInt.oDadosBancoIntegracoes.sUsuario);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "TIMEOUTVENDAS");
                            sSQL = sSQL.Parametro("dscvalor", oInt.TimeOutVendas.ToString());

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "TOKEN");
                            sSQL = sSQL.Parametro("dscvalor", oInt.Token);

                            sSQL += clsComandos.InsertConfiguracaoERPParceiros();
                            sSQL = sSQL.Parametro("dscchave", "URL");
                            sSQL = sSQL.Parametro("dscvalor", oInt.Url);

                            // The store code and user are read from ProPublicas, not from
                            // oDadosBanco.sContrato, which the read methods use. The type flag is
                            // "1" and the terminal is empty.
                            sSQL = sSQL.Parametro("codloja", Almevik.ProPublicas.sCodLoja);
                            sSQL = sSQL.Parametro("dscsecao", sSecao);
                            sSQL = sSQL.Parametro("flgtipo", 1.ToString());
                            sSQL = sSQL.Parametro("codterminal", "");
                            sSQL = sSQL.Parametro("codusuariosistema", Almevik.ProPublicas.sUser);
                        }
                    }
                    // When no partner was known the string stays empty and nothing runs, but
                    // bResult still becomes true.
                    if (sSQL != string.Empty)
                    {
                        ExecInput(sSQL);
                    }
                    bResult = true;
                }
            }
            catch (Exception e)
            {
                throw (e);
            }
            return bResult;
        }
        #endregion
    }
}
