/*
 * Wraps one Npgsql connection and one shared command for the PostgreSQL database described by a
 * DadosBancoIntegracoes record, and runs the statements built by clsComandosNexus over them.
 * Conectar must succeed before any query, since only then is the command bound to the connection.
 * Reads go through ExecSelectAsync, which another thread can stop with CancelExecSQL, while
 * CloseConnection stops a pending Conectar. Both use the CancellationTokenSource fields, the
 * Status value and the two Abort flags, which ResumeConnection resets. PutVendas upserts one sale
 * by looking up its key and then running an insert or an update.
 */
using Auxiliares;
using Nexus.Comandos;
using System;
using System.Data;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;


namespace Nexus.Conexao
{
    internal class clsConexaoNexus
    {

        /// <summary>
        /// Tracks which stop request is in progress: CancelExecSQL sets CancelingExec,
        /// ExecSelectAsync sets CanceledExec when it sees the cancel, CloseConnection sets
        /// ConnectionClosing, Conectar turns that into ConnectionClosed, and ResumeConnection
        /// returns to None.
        /// </summary>
        private enum Status
        {
            CancelingExec,
            CanceledExec,
            ConnectionClosing,
            ConnectionClosed,
            None
        }
        /// <summary>
        /// Runs the query through the synchronous ExecSelect and reports whether it returned at
        /// least one row; query errors propagate to the caller.
        /// </summary>
        private bool ifexists(string sSQL)
        {
            DataTable oDataTable = null;

            try
            {
                oDataTable = ExecSelect(sSQL);
            }
            catch (Exception)
            {
                throw;
            }
            return (oDataTable != null && oDataTable.Rows.Count > 0);
        }

        /// <summary>
        /// The single command reused by every query method: each one clears its parameters and
        /// overwrites CommandText, so calls on one instance must not overlap.
        /// </summary>
        Npgsql.NpgsqlCommand oCommand = null;
        Npgsql.NpgsqlConnection oConnection = null;
        /// <summary>
        /// tokenConnection exists only while Conectar waits for OpenAsync, and tokenConnectionExec
        /// only while ExecSelectAsync waits for its fill; both are disposed and nulled in those
        /// methods' finally blocks, which is how the cancel methods see that an operation has
        /// ended.
        /// </summary>
        private CancellationTokenSource tokenConnection = null;
        private CancellationTokenSource tokenConnectionExec = null;

        private IntegracaoERP.DadosBancoIntegracoes oDadosBanco = null;

        Status enumStatus = Status.None;
        /// <summary>
        /// Each flag becomes true when the matching wait has finished or been abandoned;
        /// CloseConnection and CancelExecSQL poll them, and Conectar and ExecSelectAsync clear them
        /// at start.
        /// </summary>
        bool AbortConnection = false;
        bool AbortExecSQL = false;

        public clsConexaoNexus(IntegracaoERP.DadosBancoIntegracoes poDadosBanco)
        {

            // The connection starts without a connection string; Conectar fills it in.
            oConnection = new Npgsql.NpgsqlConnection();
            oCommand = new Npgsql.NpgsqlCommand();

            tokenConnection = null;
            tokenConnectionExec = null;

            oDadosBanco = poDadosBanco;
            enumStatus = Status.None;

            AbortConnection = false;
            AbortExecSQL = false;
        }

        public void CancelExecSQL()
        {
            enumStatus = Status.CancelingExec;

            // Copied to a local because ExecSelectAsync may dispose and null the field on its own
            // thread at any moment; a token already disposed there just means the query has ended.
            CancellationTokenSource tokenExec = tokenConnectionExec;
            if (tokenExec != null)
            {
                try { tokenExec.Cancel(); }
                catch (ObjectDisposedException) { }
            }

            // Blocks in 100 ms steps until ExecSelectAsync sets AbortExecSQL in its finally block,
            // its token field is released, or the connection is no longer open.
            while (!AbortExecSQL && tokenConnectionExec != null && oCommand != null && oConnection != null && oConnection.State == System.Data.ConnectionState.Open)
            {
                Thread.Sleep(100);
            }

            // Set even when no query was running, so the flag stays true until the next
            // ExecSelectAsync or ResumeConnection clears it.
            AbortExecSQL = true;
        }

        public void CloseConnection()
        {

            // Set before cancelling because Conectar checks this value after its wait, so a
            // connection that still manages to open is reported as cancelled.
            enumStatus = Status.ConnectionClosing;

            CancellationTokenSource tokenConn = tokenConnection;
            if (tokenConn != null)
            {
                try { tokenConn.Cancel(); }
                catch (ObjectDisposedException) { }
            }

            // Polls in 100 ms steps; the loop ends once Conectar sets AbortConnection or releases
            // its token, or the connection reaches the Open state.
            while (!AbortConnection && tokenConnection != null && oConnection != null && oConnection.State != System.Data.ConnectionState.Open)
            {
                Thread.Sleep(100);
            }

            AbortConnection = true;
        }

        public bool Conectar(IntegracaoERP.DadosBancoIntegracoes poDadosBanco)
        {
            bool bRetorno = false;

            try
            {
                if (this.oDadosBanco != null) this.oDadosBanco = poDadosBanco;

                AbortConnection = false;

                // When the connection is already open nothing is attempted and false is returned,
                // since bRetorno is only set inside this block.
                if (oConnection.State != System.Data.ConnectionState.Open)
                {

                    // Timeout is the connect timeout in seconds, and Persist Security Info=false
                    // keeps the password out of ConnectionString once the connection is open.
                    oConnection.ConnectionString = string.Concat(
                    "server=", poDadosBanco.sHost,
                    ";UserId=", poDadosBanco.sUsuario,
                    ";Password=", poDadosBanco.sSenha,
                    ";Port=", poDadosBanco.sPorta,
                    ";Database=", poDadosBanco.sBanco,
                    ";Persist Security Info=false;Timeout=30;"
                    );

                    tokenConnection = new CancellationTokenSource();
                     
                    // OpenAsync is polled every 100 ms instead of awaited so that CloseConnection
                    // on another thread can break the wait by cancelling the token; the
                    // OperationCanceledException from ThrowIfCancellationRequested is swallowed
                    // below, and the outcome is judged from the connection state.
                    Task task =  oConnection.OpenAsync(tokenConnection.Token);

                    try
                    {
                        while (!task.IsCompleted && !task.IsFaulted && !task.IsCanceled)
                        {
                            Thread.Sleep(100);
                            tokenConnection.Token.ThrowIfCancellationRequested();
                        }
                    }
                    catch (Exception ex)
                    {
                        if (ex != null) { }
                    }

                    // The Open state is the only success signal, because a cancelled or faulted
                    // open leaves the loop the same way a completed one does.
                    bRetorno = (oConnection.State == System.Data.ConnectionState.Open);

                    //Encerrado a conexão por comando externo
                    if (enumStatus == Status.ConnectionClosing)
                    {
                        // Reached when CloseConnection ran during the wait: even an open
                        // connection is reported as a failure, and setting ConnectionClosed and
                        // AbortConnection releases CloseConnection's polling loop.
                        bRetorno = false;
                        enumStatus = Status.ConnectionClosed;
                        AbortConnection = true;
                        throw new Exception("Conexão Cancelada");
                    }

                    // Only a successful open binds the shared command, which every query method
                    // relies on.
                    if (bRetorno) oCommand.Connection = oConnection;
                    else
                    {
                        // When the open task faulted, the message of its inner exception is
                        // raised; otherwise a generic connection error is raised.
                        if (task != null && task.Exception != null && task.Exception.InnerException != null) throw new Exception(task.Exception.InnerException.Message);
                        else throw new Exception("Erro ao Conectar no Banco de Dados");
                    }

                }


            }
            catch (Exception ex)
            {
                bRetorno = false;
                // Rethrown as a new Exception carrying only the inner exception's message when
                // there is one, so callers see the driver's text but not the original exception
                // type.
                if (ex != null && ex.InnerException != null) throw new Exception(ex.InnerException.Message);
                else throw ex;
            }
            finally
            {
                // Disposing and nulling the token here is what lets CloseConnection's loop see
                // that the open attempt is over.
                if (tokenConnection != null)
                {
                    tokenConnection.Dispose();
                    tokenConnection = null;
                }
            }

            return bRetorno;
        }

        /// <summary>
        /// Detaches the shared command before closing, and discards any exception thrown while
        /// closing.
        /// </summary>
        public void DesconectarNexus()
        {
            try
            {
                if (oConnection != null)
                {
                    oCommand.Connection = null;
                    oConnection.Close();
                }
            }
            catch (Exception)
            {

            }

        }


        /// <summary>
        /// Synchronous fill with no way to cancel it; parameters are cleared first, so the SQL must
        /// carry all its values inline.
        /// </summary>
        public DataTable ExecSelect(string sSQL)
        {
            Npgsql.NpgsqlDataAdapter strDa_Select = null;
            DataTable dtResult = null;

            try
            {

                oCommand.Parameters.Clear();

                oCommand.CommandText = sSQL;

                strDa_Select = new Npgsql.NpgsqlDataAdapter(oCommand);
                dtResult = new DataTable();


                strDa_Select.Fill(dtResult);

            }
            catch (Exception ex)
            {
                dtResult = null;
                if (ex != null && ex.InnerException != null) throw new Exception(ex.InnerException.Message);
                else throw ex;
            }
            finally
            {
                if (strDa_Select != null) strDa_Select.Dispose();
            }

            return dtResult;
        }

        /// <summary>
        /// Runs the fill on a worker task and polls every 100 ms, so CancelExecSQL can stop the
        /// wait. Cancelling asks the server to stop the command and waits for the fill to end, and
        /// the partly filled table is still returned.
        /// </summary>
        public DataTable ExecSelectAsync(string sSQL)
        {
            Npgsql.NpgsqlDataAdapter daSelect = null;
            DataTable dtResult = null;

            try
            {
                // Cleared so that a CancelExecSQL issued from now on waits for this query's
                // finally block.
                AbortExecSQL = false;

                oCommand.Parameters.Clear();

                oCommand.CommandText = sSQL;

                daSelect = new Npgsql.NpgsqlDataAdapter(oCommand);
                dtResult = new DataTable();

                tokenConnectionExec = new CancellationTokenSource();
                // The token given to Task.Run only keeps the fill from starting if it is already
                // cancelled; once the fill is running, only oCommand.Cancel below can stop it.
                Task task = Task.Run(() => { daSelect.Fill(dtResult); }, tokenConnectionExec.Token);

                try
                {
                    while (!task.IsCompleted && !task.IsFaulted && !task.IsCanceled)
                    {
                        Thread.Sleep(100);
                        tokenConnectionExec.Token.ThrowIfCancellationRequested();
                    }
                }
                catch (Exception ex)
                {
                    if (ex != null) { }
                }

                // Waiting for the task matters because finally disposes the adapter the worker is
                // still using; errors from the cancelled fill are discarded.
                if (tokenConnectionExec.IsCancellationRequested)
                {
                    enumStatus = Status.CanceledExec;
                    try { oCommand.Cancel(); }
                    catch (Exception) { }
                    try { task.Wait(); }
                    catch (AggregateException) { }
                }
                else if (task.IsFaulted && task.Exception != null)
                {
                    // A fill error is thrown as the AggregateException, and the outer catch
                    // reduces it to the message of its first inner exception.
                    throw task.Exception;
                }

            }
            catch (Exception ex)
            {
                if (ex != null && ex.InnerException != null) throw new Exception(ex.InnerException.Message);
                else throw ex;
            }
            finally
            {

                if (tokenConnectionExec != null)
                {
                    tokenConnectionExec.Dispose();
                    tokenConnectionExec = null;
                }

                // Set on every exit path, which releases CancelExecSQL's waiting loop.
                AbortExecSQL = true;

                if (daSelect != null) daSelect.Dispose();
            }

            return dtResult;
        }


        /// <summary>
        /// Runs SelectLotes for the configured schema through the cancellable ExecSelectAsync;
        /// errors are rethrown as their inner exception when one exists.
        /// </summary>
        public DataTable GetLotes()
        {
            DataTable oDataTable = null;

            try
            {
                string sSQL = clsComandosNexus.SelectLotes(oDadosBanco.sSchema);
                oDataTable = this.ExecSelectAsync(sSQL);
            }
            catch (Exception ex)
            {
                oDataTable = null;
                if (ex.InnerException != null) throw ex.InnerException;
                else throw ex;
            }

            return oDataTable;
        }


        /// <summary>
        /// Same pattern as GetLotes, using SelectProdutos.
        /// </summary>
        public DataTable GetProdutos()
        {
            DataTable oDataTable = null;

            try
            {
                string sSQL = clsComandosNexus.SelectProdutos(oDadosBanco.sSchema);
                oDataTable = ExecSelectAsync(sSQL);
            }
            catch (Exception ex)
            {
                oDataTable = null;
                if (ex.InnerException != null) throw ex.InnerException;
                else throw ex;
            }

            return oDataTable;
        }

        /// <summary>
        /// Stores one sale keyed by pedido_id and data_pedido: the key is looked up first, then the
        /// shared command runs InsertVenda for a new key or UpdateVenda for an existing one, with
        /// sJSON saved as the raw payload. Returns true when the write touched at least one row.
        /// </summary>
        public bool PutVendas(Nexus.JSON.Vendas.Envio oJSON, string sJSON, int iplataforma_id, string splataforma_nome)
        {
            bool bRetorno = false;

            try
            {
                bool bExiste;
                string sSQL = "";

                sSQL = clsComandosNexus.SelectVendaIntegracaoExiste(oDadosBanco.sSchema);

                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                AdicionarParametro("pedido_id", oJSON.pedido_id, false);
                AdicionarParametro("data_inclusao", oJSON.data_pedido, false);

                // Filled directly rather than through ExecSelect, because ExecSelect would clear
                // the two key parameters just added.
                using (Npgsql.NpgsqlDataAdapter daSelect = new Npgsql.NpgsqlDataAdapter(oCommand))
                {
                    DataTable dtResult = new DataTable();
                    daSelect.Fill(dtResult);
                    bExiste = dtResult.Rows.Count > 0;
                }

                if (!bExiste)
                {
                    sSQL = clsComandosNexus.InsertVenda(oDadosBanco.sSchema);

                }
                else sSQL = clsComandosNexus.UpdateVenda(oDadosBanco.sSchema);

                // Parameters are rebuilt from scratch because the lookup's parameters are still on
                // the shared command.
                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                AdicionarParametro("dados", sJSON, false);
                AdicionarParametro("integracao_id", oJSON.integracao_id, true);
                AdicionarParametro("plataforma_id", iplataforma_id, true);
                AdicionarParametro("plataforma_nome", splataforma_nome, false);
                AdicionarParametro("data_inclusao", oJSON.data_pedido, false);
                AdicionarParametro("pedido_id", oJSON.pedido_id, false);
                AdicionarParametro("status", oJSON.status, false);
                // Requires faturamento to hold at least one entry with a non-null chave; the key
                // is upper-cased and every CFE and NFE removed, so "NFe123" becomes "NFE123" and
                // then "123".
                AdicionarParametro("chavenfe", oJSON.faturamento[0].chave.ToUpper().Replace("CFE", "").Replace("NFE", ""), false);
                // The XML column is written as an empty string on every insert and update from
                // this method.
                AdicionarParametro("xmlnfe", "", false);

                bRetorno = oCommand.ExecuteNonQuery() > 0;

            }
            catch (Exception ex)
            {
                bRetorno = false;
                if (ex.InnerException != null) throw ex.InnerException;
                else throw ex;
            }

            return bRetorno;
        }

        /// <summary>
        /// A null value is sent as SQL NULL. Non-numeric values get the Unknown type, which Npgsql
        /// sends as text for PostgreSQL to resolve from where the parameter is used, so strings
        /// such as data_pedido can match columns of other types. Numeric values keep the type
        /// inferred from their CLR type.
        /// </summary>
        private void AdicionarParametro(string sNome, object oValor, bool bNumerico)
        {
            Npgsql.NpgsqlParameter oParametro = new Npgsql.NpgsqlParameter(sNome, oValor ?? DBNull.Value);
            if (!bNumerico) oParametro.NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Unknown;
            oCommand.Parameters.Add(oParametro);
        }

        /// <summary>
        /// Runs a statement without parameters; it returns true only when at least one row was
        /// affected, so a statement that changes nothing returns false rather than throwing.
        /// </summary>
        public bool PutSQL(string sSQL)
        {
            bool bRetorno = false;

            try
            {
                oCommand.Parameters.Clear();
                oCommand.CommandText = sSQL;
                int iretorno = oCommand.ExecuteNonQuery();
                bRetorno = iretorno > 0;
            }
            catch (Exception ex)
            {
                bRetorno = false;
                if (ex != null && ex.InnerException != null) throw new Exception(ex.InnerException.Message);
                else throw ex;
            }
            finally
            {

            }

            return bRetorno;
        }

        // Resume status
        public void ResumeConnection()
        {
            // Needed before reconnecting if CloseConnection left the status at ConnectionClosing;
            // otherwise the next Conectar throws even when the open succeeds.
            enumStatus = Status.None;
            AbortConnection = false;
            AbortExecSQL = false;
        }

    }
}
