/*
 * Loads the store's active platforms from TB_ECOMMERCE_CONFIG into Ativos and dispatches on the
 * platform enum to each platform's own class for settings, admin functions, carriers and
 * integration. Screens pass a platform enum, and IndiceAtivo turns it into an index into Ativos by
 * matching the platform's code. Executar is meant as a thread's start: it loops over Ativos until
 * the static bTerminar is set, idles while bSuspend is set, and reports failures through
 * DisplayMessage. Ativo must run first; until it does, every lookup of a platform finds nothing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Almevik;
using Auxiliares;
using Conexao;
using static Conexao.ADOSeven;
using clseCommerce.Classes;
using clseCommerce.Forms;

namespace clseCommerce
{
    /// <summary>
    /// The e-commerce facade the program's screens and background services use: it lists the platforms
    /// that are active for the store (TB_ECOMMERCE_CONFIG), reads and writes each one's settings, opens
    /// their settings and admin screens, and runs the upload/download of every active platform on a
    /// worker thread through each platform's own class.
    /// </summary>
    public class eCommerce
    {
        /// <summary>The worker's state as the services read it while pausing or stopping it.</summary>
        public enum ThreadStatus
        {
            TerminateZero,
            AtZero,
            Running,
            /// <summary>
            /// Stopped and Suspended are aliases with the same values as TerminateZero (0) and
            /// AtZero (1), so _tsStatus == ThreadStatus.Stopped holds exactly when it is
            /// TerminateZero. Running is 2.
            /// </summary>
            Stopped = TerminateZero,
            Suspended = AtZero
        }

        /// <summary>Requests to the worker: pause (bSuspend) and end (bTerminar).</summary>
        public static bool bSuspend;
        /// <summary>
        /// Both flags are static, so setting one affects every eCommerce worker at once. The loop
        /// checks them about every 200 ms, between platforms and during the wait, but not while a
        /// platform's call is running.
        /// </summary>
        public static bool bTerminar;

        public static StringBuilder _sbLog = new StringBuilder();
        public static Data _oData = new Data();

        /// <summary>
        /// Raised synchronously on the caller's thread. From Executar that is the worker thread, so
        /// a handler that touches controls must marshal to the screen itself.
        /// </summary>
        public event DisplayEvent DisplayMessage;

        public IWin32Window Tela;
        /// <summary>
        /// The database Ativo reads from; it is also passed to every platform's DadosConfiguracao,
        /// so settings are read and written in the same place.
        /// </summary>
        public Auxiliar.TipoConexao ConectarEm = Auxiliar.TipoConexao.Local;
        public bool _bDebugDSV;
        /// <summary>
        /// Executar sets Running during a round, AtZero while paused and TerminateZero on exit.
        /// </summary>
        public ThreadStatus _tsStatus = ThreadStatus.Stopped;
        /// <summary>Seconds the worker waits between two rounds.</summary>
        public int SecondsTimeOut = 60;
        /// <summary>The store's active platforms, filled by Ativo.</summary>
        public List<eCommerceAtivos> Ativos;

        /// <summary>
        /// With no subscriber the call does nothing.
        /// </summary>
        public void onDisplayMessage(string sTexto, bool bErro = false)
        {
            DisplayMessage?.Invoke(sTexto, bErro);
        }

        /// <summary>Reads the store's active platforms into Ativos, and the worker's wait (SecondsTimeOut); true when there is at least one platform.</summary>
        public bool Ativo()
        {
            // The list is replaced before connecting, so a refused connection leaves Ativos empty
            // rather than stale, and the method returns false.
            Ativos = new List<eCommerceAtivos>();
            try
            {
                if (clsPublicas.ConectarBancoDados(this, ConectarEm))
                {
                    // The local command and connection serve both the local case and the case
                    // where cloud and local share one database (_bMesmoBco); the cloud ones are
                    // used only otherwise.
                    bool bLocal = ConectarEm == Auxiliar.TipoConexao.Local || clsPublicas._bMesmoBco;
                    GenericCommand oComando = bLocal ? clsPublicas._oComandoLocal : clsPublicas._oComandoNuvem;
                    GenericSql oAdo = bLocal ? clsPublicas._oAdoLocal : clsPublicas._oAdoNuvem;
                    DataTable dtDados = null;
                    Exception oErro = null;
                    // Command objects live in clsPublicas and are reused, so earlier parameters
                    // are cleared before this query adds its own.
                    oComando.Parameters.Clear();
                    oComando.CommandText = StringConexao.SelecteCommerceConfig("S;");
                    oComando.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
                    // Only rows whose status is "A" are returned.
                    oComando.Parameters.AddWithValue("@statusecommerce", "A");
                    // Rows are added only when the read reports success and yields a table. Codes
                    // are trimmed so that IndiceAtivo's exact comparison can match them.
                    if (oAdo.GenericReadSql(ref dtDados, oComando, "TB_ECOMMERCE_CONFIG", ref oErro, true) && dtDados != null)
                        foreach (DataRow dr in dtDados.Rows)
                            Ativos.Add(new eCommerceAtivos(dr["COD_ECOMMERCE"].ToString().Trim(), dr["DSC_ECOMMERCE"].ToString().Trim(), dr["STATUS_ECOMMERCE"].ToString().Trim()));
                    // The error is rethrown after any rows were added. The finally block still
                    // disconnects, and the caller gets the exception instead of a result.
                    if (oErro != null)
                        throw oErro;
                    // Read while the connection is still open; a stored positive TimeOut replaces
                    // SecondsTimeOut.
                    DadosConfiguracaoGeral("R");
                }
            }
            finally
            {
                // Runs after success, after an error and when the connection was refused alike.
                clsPublicas.DesconectarBancoDados(ConectarEm);
            }
            return Ativos.Count > 0;
        }

        /// <summary>Opens the settings screen of the active platforms.</summary>
        public void Configurar()
        {
            // The form gets this facade, so its reads and writes act on this Ativos. The using
            // block disposes the form once the modal dialog closes.
            using (FormConfigeCommerce oForm = new FormConfigeCommerce())
            {
                oForm._oEcommerce = this;
                oForm.ShowDialog(Tela);
            }
        }

        /// <summary>Reads ("R") or writes ("W") the platform's settings into its entry of Ativos; the entry's index, -1 when it isn't active.</summary>
        public int DadosConfiguracao(Publicas.enumeCommerce eCommerce, string sGravarLer)
        {
            // Returns -1 when the platform isn't active or Ativo hasn't run; callers must check
            // before indexing.
            int iIndex = IndiceAtivo(eCommerce);
            if (iIndex < 0)
                return iIndex;
            eCommerceAtivos oAtivo = Ativos[iIndex];
            // eCommerceAtivos is a class, so the platform's class receives the same object Ativos
            // holds, and what it reads into it is seen through Ativos at once.
            switch (eCommerce)
            {
                case Publicas.enumeCommerce.NAPP: clsNAPP.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                // The settings screen's eLinxAtatacado and eMagento2 fields are VTEX's and EComPlus's settings, key for key.
                case Publicas.enumeCommerce.eLinxAtatacado:
                case Publicas.enumeCommerce.VTEX: clsVTEX.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.FarmaciaAPP: clsFarmaciaAPP.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.WEBFarmas: clsWEBFARMAS.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.RAPPI: clsRAPPI.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.eMagento2:
                case Publicas.enumeCommerce.EComPlus: clsEComPlus.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.iFoodMercado: clsiFoodMercado.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.ePadoca: clsePadoca.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.MagentoAPI: clsMagentoAPI.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
                case Publicas.enumeCommerce.Magento: clsMagento.DadosConfiguracao(Tela, oAtivo, ConectarEm, sGravarLer); break;
            }
            return iIndex;
        }

        /// <summary>Puts the platform's default settings into its entry of Ativos; the entry's index.</summary>
        public int DefaultDadosConfiguracao(Publicas.enumeCommerce eCommerce)
        {
            int iIndex = IndiceAtivo(eCommerce);
            if (iIndex < 0)
                return iIndex;
            // Platforms with no case here, such as eLinxAtatacado and eMagento2, keep their entry
            // unchanged but still get their index back.
            switch (eCommerce)
            {
                case Publicas.enumeCommerce.NAPP: clsNAPP.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.VTEX: clsVTEX.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.FarmaciaAPP: clsFarmaciaAPP.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.WEBFarmas: clsWEBFARMAS.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.RAPPI: clsRAPPI.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.EComPlus: clsEComPlus.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.iFoodMercado: clsiFoodMercado.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.ePadoca: clsePadoca.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.MagentoAPI: clsMagentoAPI.DefaultDadosConfiguracao(Ativos[iIndex]); break;
                case Publicas.enumeCommerce.Magento: clsMagento.DefaultDadosConfiguracao(Ativos[iIndex]); break;
            }
            return iIndex;
        }

        /// <summary>Reads or writes the settings shared by every platform (the worker's wait).</summary>
        public void DadosConfiguracaoGeral(string sGravarLer)
        {
            // The current wait is passed by ref as the starting text, so the call can replace it.
            string sTempo = SecondsTimeOut.ToString();
            ProPublicas.Configuracao(Tela, "ECOMMERCE", "TimeOut", ref sTempo, ProPublicas.ConfiguracaoEnum.Apotheke, string.Empty, ProPublicas.sCodLoja, ConectarEm, sGravarLer);
            int iTempo;
            // Only a positive integer replaces the wait: "90" sets 90, while "0", "-5" or "abc"
            // keep the previous value (60 at first).
            if (int.TryParse(sTempo, out iTempo) && iTempo > 0)
                SecondsTimeOut = iTempo;
        }

        /// <summary>True when the platform has admin functions; emTipo is the enum that lists them.</summary>
        public bool GetFuncoesAdm(Publicas.enumeCommerce eCommerce, ref Type emTipo)
        {
            switch (eCommerce)
            {
                case Publicas.enumeCommerce.NAPP: emTipo = typeof(clsNAPP.enumNAPP_ADM); break;
                case Publicas.enumeCommerce.VTEX: emTipo = typeof(clsVTEX.enumVTEX_ADM); break;
                case Publicas.enumeCommerce.FarmaciaAPP: emTipo = typeof(clsFarmaciaAPP.enumFarmaciaAPP_ADM); break;
                case Publicas.enumeCommerce.EComPlus: emTipo = typeof(clsEComPlus.enumEComPlus_ADM); break;
                case Publicas.enumeCommerce.iFoodMercado: emTipo = typeof(clsiFoodMercado.enumiFoodMercado_ADM); break;
                case Publicas.enumeCommerce.ePadoca: emTipo = typeof(clsePadoca.enumePadoca_ADM); break;
                case Publicas.enumeCommerce.MagentoAPI: emTipo = typeof(clsMagentoAPI.enumMagentoAPI_ADM); break;
                // WEBFarmas, RAPPI, Magento and any other platform without a case return false
                // with emTipo null.
                default: emTipo = null; break;
            }
            return emTipo != null;
        }

        /// <summary>Runs the platform's admin function (the first its list holds).</summary>
        public void FuncaoAdministrativa(Publicas.enumeCommerce eCommerce)
        {
            int iIndex = IndiceAtivo(eCommerce);
            // An inactive platform returns quietly.
            if (iIndex < 0)
                return;
            // Each case builds a new platform instance tied to this facade and the entry, and
            // passes one fixed function: RastreioEntrega for NAPP, Correios for the rest.
            // Platforms without a case do nothing.
            switch (eCommerce)
            {
                case Publicas.enumeCommerce.NAPP:
                    new clsNAPP { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsNAPP.enumNAPP_ADM.RastreioEntrega, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.VTEX:
                    new clsVTEX { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsVTEX.enumVTEX_ADM.Correios, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.FarmaciaAPP:
                    new clsFarmaciaAPP { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsFarmaciaAPP.enumFarmaciaAPP_ADM.Correios, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.EComPlus:
                    new clsEComPlus { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsEComPlus.enumEComPlus_ADM.Correios, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.iFoodMercado:
                    new clsiFoodMercado { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsiFoodMercado.enumiFoodMercado_ADM.Correios, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.ePadoca:
                    new clsePadoca { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsePadoca.enumePadoca_ADM.Correios, Ativos[iIndex]);
                    break;
                case Publicas.enumeCommerce.MagentoAPI:
                    new clsMagentoAPI { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.FuncaoAdministrativa(clsMagentoAPI.enumMagentoAPI_ADM.Correios, Ativos[iIndex]);
                    break;
            }
        }

        /// <summary>The platform's carriers, for the carriers' settings screen.</summary>
        public List<DadosTransportador> GetTransportador(Publicas.enumeCommerce eCommerce)
        {
            int iIndex = IndiceAtivo(eCommerce);
            List<DadosTransportador> lsRetorno = null;
            // An inactive platform is switched as eNaoInformado, which no case matches, so Ativos
            // is never indexed with -1.
            switch (iIndex < 0 ? Publicas.enumeCommerce.eNaoInformado : eCommerce)
            {
                case Publicas.enumeCommerce.VTEX: lsRetorno = new clsVTEX { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.GetTransportador(); break;
                case Publicas.enumeCommerce.FarmaciaAPP: lsRetorno = new clsFarmaciaAPP { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.GetTransportador(); break;
                case Publicas.enumeCommerce.iFoodMercado: lsRetorno = new clsiFoodMercado { oeComm = this, oDadoseCommerce = Ativos[iIndex] }.GetTransportador(); break;
            }
            // Never null: an inactive platform, or one without a case, yields an empty list.
            return lsRetorno ?? new List<DadosTransportador>();
        }

        /// <summary>
        /// The worker (a thread's start): each round runs every active platform, "U" uploading, "D"
        /// downloading, anything else both; it pauses while bSuspend is set and ends when bTerminar is.
        /// </summary>
        public void Executar(object oIntegracao)
        {
            // A null or non-string argument becomes "", which runs both directions. Case is
            // ignored, so "u" uploads only.
            string sIntegracao = (oIntegracao as string ?? "").ToUpper();
            try
            {
                while (!bTerminar)
                {
                    // While paused, the status reads AtZero (Suspended), no platform is called,
                    // and the flag is polled every 200 ms.
                    if (bSuspend)
                    {
                        _tsStatus = ThreadStatus.AtZero;
                        Thread.Sleep(200);
                        continue;
                    }
                    _tsStatus = ThreadStatus.Running;
                    // If Ativo never ran, Ativos is null and each round is simply empty instead of
                    // throwing.
                    foreach (eCommerceAtivos oAtivo in Ativos ?? new List<eCommerceAtivos>())
                    {
                        // Stop and pause are honoured between platforms; a platform already
                        // running finishes first.
                        if (bTerminar || bSuspend)
                            break;
                        if (sIntegracao != "D")
                            ExecutarCanal(oAtivo, "U");
                        // The flags are checked again after the upload, so a stop or pause
                        // requested meanwhile skips that platform's download.
                        if (sIntegracao != "U" && !bTerminar && !bSuspend)
                            ExecutarCanal(oAtivo, "D");
                    }
                    // Waits SecondsTimeOut in 200 ms ticks: 60 s gives 300 ticks. A stop or pause
                    // ends the wait at the next tick.
                    for (int i = 0; i < SecondsTimeOut * 5 && !bTerminar && !bSuspend; i++)
                        Thread.Sleep(200);
                }
            }
            catch (ThreadAbortException)
            {
            }
            finally
            {
                // Reached on a normal end and on an abort alike, leaving the status TerminateZero
                // (Stopped).
                _tsStatus = ThreadStatus.TerminateZero;
            }
        }

        /// <summary>One platform's upload ("U") or download ("D"), through its own class and settings, read into a fresh entry as at the first round.</summary>
        private void ExecutarCanal(eCommerceAtivos oAtivo, string sIntegracao)
        {
            try
            {
                // Each call uses a fresh entry, so every round reads the settings again and edits
                // from the settings screen apply from the next round. The worker never writes into
                // the entries the screens hold.
                oAtivo = new eCommerceAtivos(oAtivo.Codigo, oAtivo.Descricao, oAtivo.Status);
                // The stored code is matched to an enum member through its Description, the
                // reverse of IndiceAtivo's lookup.
                Publicas.enumeCommerce eCanal = clsEnum.ToEnumFromDescription<Publicas.enumeCommerce>(oAtivo.Codigo);
                // Codes without a case here, such as eLinxAtatacado or eMagento2, run nothing.
                switch (eCanal)
                {
                    case Publicas.enumeCommerce.NAPP:
                        clsNAPP.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsNAPP { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.VTEX:
                        clsVTEX.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsVTEX { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.FarmaciaAPP:
                        clsFarmaciaAPP.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsFarmaciaAPP { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.WEBFarmas:
                        clsWEBFARMAS.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsWEBFARMAS { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.RAPPI:
                        clsRAPPI.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsRAPPI { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.EComPlus:
                        clsEComPlus.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsEComPlus { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.iFoodMercado:
                        clsiFoodMercado.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsiFoodMercado { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.ePadoca:
                        clsePadoca.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsePadoca { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.MagentoAPI:
                        clsMagentoAPI.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsMagentoAPI { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                    case Publicas.enumeCommerce.Magento:
                        clsMagento.DadosConfiguracao(Tela, oAtivo, ConectarEm, "R");
                        new clsMagento { oeComm = this, oDadoseCommerce = oAtivo }.Executar(sIntegracao);
                        break;
                }
            }
            catch (Exception ex)
            {
                // An exception from one platform ends only that call. It is reported with the
                // platform's name as an error, and the round goes on with the next platform.
                onDisplayMessage(oAtivo.Descricao + "\n" + ex.Message, true);
            }
        }

        /// <summary>
        /// Compares the enum's Description with each entry's trimmed code, exactly and
        /// case-sensitively. The first match wins when codes repeat, and the result is -1 when
        /// Ativos is null or nothing matches.
        /// </summary>
        private int IndiceAtivo(Publicas.enumeCommerce eCommerce)
        {
            string sCodigo = Publicas.EnumDescription(eCommerce);
            return Ativos == null ? -1 : Ativos.FindIndex(p => p.Codigo == sCodigo);
        }

        /// <summary>Turns the \uXXXX escapes of a JSON text into their characters.</summary>
        public static string UnicodeToString(string sTexto)
        {
            // Null and empty text come back unchanged.
            if (string.IsNullOrEmpty(sTexto))
                return sTexto;
            return Regex.Replace(sTexto, @"\\u([0-9A-Fa-f]{4})", m => ((char)Convert.ToInt32(m.Groups[1].Value, 16)).ToString());
        }

        /// <summary>An active platform of the store and its settings.</summary>
        public class eCommerceAtivos
        {
            // Properties: the settings screen's list binds to them (ValueMember, DisplayMember).
            public string Codigo { get; set; }
            public string Descricao { get; set; }
            /// <summary>
            /// A field rather than a property, holding STATUS_ECOMMERCE as read and trimmed.
            /// </summary>
            public string Status;
            /// <summary>
            /// The text settings start as "" rather than null, so an entry that was never
            /// configured yields empty strings.
            /// </summary>
            public string URL = "";
            public string URLToken = "";
            // VTEX's price API, on a host of its own (setting "URL Preco").
            public string URLPreco = "https://api.vtex.com/{nomedaconta}/pricing/prices/";
            public string Usuario = "";
            public string Senha = "";
            public string Chave = "";
            public string Token = "";
            public string TokenValidade = "";
            public string TokenType = "";
            public string ClientId = "";
            public string Scope = "";
            public string LojaNumeroCRF = "";
            public string VendedorPadrao = "";
            public string ContatoPadrao = "";
            public string BrandId_Marca = "";
            public string DataResetCatalog = "";
            public string ProprietarioCNPJCPF = "";
            public string ProprietarioEMail = "";
            public string LojaFarmaceutico = "";
            public string LojaResponsavelNome = "";
            public string LojaResponsavelCPF = "";
            /// <summary>
            /// The flags start false until something assigns them.
            /// </summary>
            public bool Rastreio;
            public bool Cadastrar;
            public bool Preco;
            public bool Estoque;
            public bool Venda;
            public bool Correio;
            /// <summary>
            /// Null until something assigns the contract.
            /// </summary>
            public Correios oDadosCorreio;
            public List<DadosTransportador> oDadosTransportador;

            /// <summary>
            /// Only the code, name and status are set here; every other setting keeps its default
            /// until assigned.
            /// </summary>
            public eCommerceAtivos(string sCodigo, string sDescricao, string sStatus)
            {
                Codigo = sCodigo;
                Descricao = sDescricao;
                Status = sStatus;
            }

            /// <summary>The platform's name, as the settings screen's list shows it before its DisplayMember is set.</summary>
            public override string ToString()
            {
                // May be null when the entry was built with a null name.
                return Descricao;
            }

            /// <summary>The post office contract the platform's labels are requested with.</summary>
            public class Correios
            {
                public string CartaoPostagem = "";
                public string CodigoAdministrativo = "";
                public string DimensoesEmbalagem = "";
                public string IdContrato = "";
                /// <summary>
                /// 0 until assigned.
                /// </summary>
                public long IdServico;
                public string NumeroDiretoria = "";
                public string Senha = "";
                public string URL = "";
                public string Usuario = "";

                public Correios()
                {
                }

                /// <summary>
                /// Copies all nine values, one per field, in the order of the parameters.
                /// </summary>
                public Correios(string sCartaoPostagem, string sCodigoAdministrativo, string sDimensoesEmbalagem, string sIdContrato, long lIdServico, string sNumeroDiretoria, string sSenha, string sURL, string sUsuario)
                {
                    CartaoPostagem = sCartaoPostagem;
                    CodigoAdministrativo = sCodigoAdministrativo;
                    DimensoesEmbalagem = sDimensoesEmbalagem;
                    IdContrato = sIdContrato;
                    IdServico = lIdServico;
                    NumeroDiretoria = sNumeroDiretoria;
                    Senha = sSenha;
                    URL = sURL;
                    Usuario = sUsuario;
                }
            }
        }

        /// <summary>A post office service and the platform's carrier it stands for.</summary>
        public class DadosTransportador
        {
            /// <summary>
            /// Pairs a post office service (its code, id, image and name) with the platform's
            /// carrier (its code and name). The parameterless constructor leaves the texts "" and
            /// the id 0.
            /// </summary>
            public string CodigoCorreios = "";
            public string CodigoeCommerce = "";
            public long idServicoCorreios;
            public string ImagemCorreios = "";
            public string NomeCorreios = "";
            public string NomeeCommerce = "";

            public DadosTransportador()
            {
            }

            public DadosTransportador(string sCodigoCorreios, string sCodigoeCommerce, long lIdServicoCorreios, string sImagemCorreios, string sNomeCorreios, string sNomeeCommerce)
            {
                CodigoCorreios = sCodigoCorreios;
                CodigoeCommerce = sCodigoeCommerce;
                idServicoCorreios = lIdServicoCorreios;
                ImagemCorreios = sImagemCorreios;
                NomeCorreios = sNomeCorreios;
                NomeeCommerce = sNomeeCommerce;
            }
        }

        /// <summary>An order's delivery and tracking data, as the tracking screen and the platforms exchange it.</summary>
        public class DadosPedido
        {
            /// <summary>
            /// All fields start null. The tracking screen fills eight of them and leaves
            /// TransportadoraURL, DataDespacho and StsTrack null.
            /// </summary>
            public string DtOrcamento;
            public string NroOrcamento;
            public string idePedido;
            public string nroeCommerce;
            public string codecommerce;
            public string ideTransportadora;
            public string TransportadoraNome;
            public string TransportadoraURL;
            public string CodigoRastreio;
            public string DataDespacho;
            public string StsTrack;
        }

        /// <summary>An order item's share of the order's discount.</summary>
        public class DadosProdutos
        {
            /// <summary>
            /// index and sku name the item; the decimals start at 0 until computed.
            /// </summary>
            public int index;
            public string sku;
            public decimal vProdTotal;
            public decimal dPerDescontoRateado;
            public decimal dValorDescontoRateado;
            public decimal dTotalRateado;
            public decimal d_valores_transportados;
        }

        /// <summary>The products last sent to a platform, each with the MD5 of what was sent.</summary>
        public class TXT_PromoProdutos
        {
            /// <summary>
            /// Null until a list is assigned.
            /// </summary>
            public List<DadosProdutosMD5> oProdutos;

            public class DadosProdutosMD5
            {
                public string EAN;
                public string MD5;
                public string Status;

                public DadosProdutosMD5()
                {
                }

                /// <summary>
                /// sMD is stored in MD5.
                /// </summary>
                public DadosProdutosMD5(string sEAN, string sMD, string sStatus)
                {
                    EAN = sEAN;
                    MD5 = sMD;
                    Status = sStatus;
                }
            }
        }

        /// <summary>A product's stock as an outside stock file gives it.</summary>
        public class TXT_ProdutosEstoque
        {
            /// <summary>
            /// The parameterless constructor leaves EAN null and Quantidade 0.
            /// </summary>
            public string EAN;
            public decimal Quantidade;

            public TXT_ProdutosEstoque()
            {
            }

            public TXT_ProdutosEstoque(string sEAN, decimal dQuantidade)
            {
                EAN = sEAN;
                Quantidade = dQuantidade;
            }
        }
    }
}
