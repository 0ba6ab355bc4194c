/*
 * Runs a background polling loop that reconnects to the database at most once per interval,
 * reloads the registered ERP integrations, raises ThreadAtivas with the list and then disconnects.
 * THStart is the thread body and does not read its parameter. AbortThread, called from another
 * thread, sets the suspended flag and the Aborting status under lockObject, then waits until
 * THStart's finally marks the loop as aborted. Status text goes out through DisplayStatus. The
 * file also defines the integration, database-settings and product records used by the loop and
 * the configuration form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Auxiliares;
using System.Collections;
using Npgsql;
using System.Diagnostics;
using System.Threading;
using IntegracaoERP.Conexao;
using System.Security.Cryptography;
using System.IO;
using Nexus;
using System.Text;

namespace IntegracaoERP
{
    public class ThreadIntegracoes
    {
        clsConexao oConexao;
        private List<IntegracoesCadastradas> oIntegracoesCadastradas;
        /// <summary>
        /// Aborting is the only value that ends THStart's loop; THStart sets Aborted on exit.
        /// </summary>
        Status enumStatus;
        /// <summary>
        /// Null until the first pass of the loop; after that it measures the time since the last
        /// check.
        /// </summary>
        Stopwatch swTimer;
        /// <summary>
        /// Minimum gap in milliseconds between database checks. With 5000 and the one-second sleep,
        /// elapsed times of 1000 to 5000 fail the strict &gt; test, so the next check runs after
        /// about 6 seconds.
        /// </summary>
        int iTimeOutVerBanco;
        /// <summary>
        /// Guards enumStatus and bStatusSuspended, so THStart cannot overwrite an abort requested
        /// before it began.
        /// </summary>
        private readonly object lockObject = new object();
        /// <summary>
        /// Set true only in THStart's finally; AbortThread polls it to learn that the loop has
        /// ended.
        /// </summary>
        bool bStatusAborted;
        /// <summary>
        /// While true, the loop keeps restarting its timer but skips connecting.
        /// </summary>
        bool bStatusSuspended;
        bool bStatusStarded;

        #region Construtor
        public ThreadIntegracoes()
        {
            oConexao = new clsConexao();
            oIntegracoesCadastradas = null;
            enumStatus = Status.None;
            swTimer = null;
            iTimeOutVerBanco = 5000;
            bStatusAborted = false;
            bStatusSuspended = false;
            bStatusStarded = false;
        }
        #endregion

        private enum Status
        {
            Aborted,
            Aborting,
            None,
            Started,
            Suspend
        }

        #region Eventos
        /// <summary>
        /// Evento que exibe mensagens no Log da Thread Principal
        /// </summary>
        public event DisplayStatusEvent DisplayStatus;
        public virtual void onDisplayStatus(string sTexto, bool bErro)
        {
            if (DisplayStatus != null) {
                this.DisplayStatus(sTexto, bErro);
            }
        }

        /// <summary>
        /// Evento que mostra as threads de conexao ERP que estao ativas no sistema
        /// </summary>
        public event ThreadAtivasEvent ThreadAtivas;
        public virtual void onThreadAtivas(IList<IntegracoesCadastradas> oIntegracoesCadastradas)
        {
            if (ThreadAtivas != null)
            {
                this.ThreadAtivas(oIntegracoesCadastradas);
            }
        }
        #endregion

        #region Metodos
        /// <summary>
        /// Faz abortar a thread atual e todas as filhas e derivadas
        /// somente nao eh abortada/interrompida a thread atual quando esta em processo de "sleep", caso contrario eh interrompida imediatamente.
        /// </summary>
        public void AbortThread() {
            lock (lockObject){
                bStatusSuspended = true;
                if (oConexao != null) {
                    oConexao.AbortConnection = true;
                }
                enumStatus = Status.Aborting;
            }
            // Blocks the caller until THStart's finally sets bStatusAborted. The loop notices
            // Aborting only after its current one-second sleep and any check in progress, so the
            // wait can last that long.
            while(bStatusAborted == false){
                Thread.Sleep(100); //Somente qdo esta Sleep
            }
        }

        public void THStart(Object poParam) {
            lock (lockObject) {
                // An abort requested before the thread started stays in force: the status is not
                // reset to Started, so the while condition ends the loop at once.
                if (enumStatus != Status.Aborting) {
                    enumStatus = Status.Started;
                    bStatusSuspended = false;
                }
            }
            bStatusAborted = false;
            bStatusStarded = true;
            try
            {
                onDisplayStatus("Thread Principal Iniciada !",false);
                while (!(enumStatus == Status.Aborting)) {
                    // The first pass always checks because the timer is null; later passes check
                    // only once more than iTimeOutVerBanco ms have passed.
                    if (swTimer == null || swTimer.ElapsedMilliseconds > iTimeOutVerBanco)
                    {
                        //Verificar se a thread principal n foi suspensa
                        if (!bStatusSuspended)
                        {
                            // A failed connection is reported inside Conectar and the list keeps
                            // its previous contents. The timer still restarts below, so the retry
                            // waits a full interval.
                            if (Conectar(Auxiliar.TipoConexao.EmThread))
                            {
                                GetIntegracoesERP();
                                onThreadAtivas(oIntegracoesCadastradas);
                                // Disconnects after each check, so no connection stays open across
                                // the sleeps.
                                oConexao.DesConectar();
                            }
                        }
                        //Se o time já roda iniciado
                        if (swTimer == null)
                        {
                            swTimer = new Stopwatch();
                            swTimer.Start();
                        }
                        else
                            swTimer.Restart();
                    }
                    Thread.Sleep(1000); //aguarda um segundo
                }
            }
            catch (Exception ex)
            {
                // Any exception ends the loop. The message is shown, and the finally still marks
                // the thread aborted so AbortThread can return.
                onDisplayStatus("Exception: "+ex.Message,false);
            }
            finally {
                bStatusAborted = true;
                bStatusStarded = false;
                enumStatus = Status.Aborted;
            }

        }

        /// <summary>
        /// Uses the synchronous Conectar of clsConexao. Exceptions become a status message and a
        /// false result instead of reaching THStart.
        /// </summary>
        private bool Conectar(Auxiliar.TipoConexao enumConectarEm) {
            bool bConectou = false;
            try
            {
                bConectou = oConexao.Conectar(enumConectarEm);
            }
            catch (Exception cf)
            {
                onDisplayStatus(cf.Message, false);
            }
            return bConectou;
        }

        /// <summary>
        /// Hashes the ASCII bytes of input and returns 32 uppercase hex characters, two for each of
        /// the 16 digest bytes. ASCII encoding turns characters outside that range into '?' before
        /// hashing.
        /// </summary>
        public static string CreateMD5(string input)
        {
            // Use input string to calculate MD5 hash
            using (MD5 md5 = MD5.Create())
            {
                byte[] inputBytes = System.Text.Encoding.ASCII.GetBytes(input);
                byte[] hashBytes = md5.ComputeHash(inputBytes);

                // Convert the byte array to hexadecimal string
                StringBuilder sb = new StringBuilder();
                for (int i = 0; i < hashBytes.Length; i++)
                {
                    // X2 pads to two digits, so byte 10 becomes "0A" and the output length stays
                    // fixed.
                    sb.Append(hashBytes[i].ToString("X2"));
                }
                return sb.ToString();
            }
        }

        /// <summary>
        /// Fills oIntegracoesCadastradas by reference. On an exception the message is shown and the
        /// field keeps whatever value the call left in it.
        /// </summary>
        private void GetIntegracoesERP()
        {
            try
            {
                oConexao.GetIntegracoesERP(ref oIntegracoesCadastradas, null);
            }
            catch (Exception cf)
            {
                onDisplayStatus(cf.Message, false);
            }
        }

        #endregion
    }

    #region Classes
    /// <summary>
    /// One registered ERP integration, as handed to the configuration form and to ThreadAtivas
    /// handlers. The full constructor copies each argument into the matching member.
    /// </summary>
    public class IntegracoesCadastradas
    {
        public string Ativo { get; set; }
        public string Codigo { get; set; }
        public string Descricao { get; set; }
        public string Url { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public string Token { get; set; }
        public string Chave { get; set; }
        public string Produtos { get; set; }
        public int TimeOutProdutos { get; set; }
        public string Vendas { get; set; }
        public int TimeOutVendas { get; set; }

        public DadosBancoIntegracoes oDadosBancoIntegracoes;

        public IntegracoesCadastradas() { }
        public IntegracoesCadastradas(string pAtivo, string pCodigo, string pDescricao, string pUrl, string pUsuario, string pSenha,
            string pToken, string pChave, string pProdutos, int pTimeOutProdutos, string pVendas, int pTimeOutVendas, DadosBancoIntegracoes poDadosBancoIntegracoes) { 
            Ativo               = pAtivo              ;
            Codigo              = pCodigo             ;
            Descricao           = pDescricao          ;
            Url                 = pUrl                ;
            Usuario             = pUsuario            ;
            Senha               = pSenha              ;
            Token               = pToken              ;
            Chave               = pChave              ;
            Produtos            = pProdutos           ;
            TimeOutProdutos     = pTimeOutProdutos    ;
            Vendas              = pVendas             ;
            TimeOutVendas       = pTimeOutVendas      ;
            oDadosBancoIntegracoes = poDadosBancoIntegracoes;
        }
    }

    /// <summary>
    /// Database connection settings carried by an integration; the port is held as a string and the
    /// timeout as an int.
    /// </summary>
    public class DadosBancoIntegracoes
    {
        public string sHost { get; set; }
        public string sBanco { get; set; }
        public string sUsuario { get; set; }
        public string sSenha { get; set; }
        public string sPorta { get; set; }
        public string sSchema { get; set; }
        public int iTimeOutConexao { get; set; }

        public DadosBancoIntegracoes() { }
    }

    /// <summary>
    /// A list of products, each with an EAN, an MD5 text and a status; Produtos is null until
    /// assigned.
    /// </summary>
    public class TXTProdutos
    {
        public List<Produto> Produtos;
        public class Produto
        {
            public string EAN { get; set; }
            public string MD5 { get; set; }
            public string status { get; set; }

            public Produto() { }
            public Produto(string pEAN, string pMD5, string pstatus) {
                EAN = pEAN;
                MD5 = pMD5;
                status = pstatus;
            }
        }
    }

    #endregion
}
