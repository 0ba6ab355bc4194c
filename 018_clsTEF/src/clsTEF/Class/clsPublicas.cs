/*
 * Static helpers that choose a TEF manager and run card, PIX and administrative operations through
 * client classes that exchange request and response files. GetTEF stores the chosen manager's
 * code, description and network in static fields. VerTEF runs that choice only while no code is
 * stored: it queries the active managers and shows a browse dialog when there is more than one.
 * Each file-based ex* method builds a clsTransacao with a default file name and folders, passes it
 * through ConfiguracaoTef, copies the result into a new client object and calls Executar or
 * ExecutarPendente. Receipts use a pend_/cpv_ file name pair shared by RenomearParaPendente,
 * ExibirComprovante and DeletarArquivosFimTransacao.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Almevik;
using Auxiliares;
using System.IO;

namespace clsTEF.Class
{
    /// <summary>
    /// Every member is static, so the selected manager, the cached manager table and the open
    /// receipt window are shared by the whole process.
    /// </summary>
    class clsPublicas
    {
        /// <summary>
        /// _CdTef, _DsTef and _DsRede are always written together by GetTEF from one table row. An
        /// empty _CdTef is what VerTEF reads as "no manager selected yet", and _DsTef also forms
        /// the configuration section name "TEF &lt;description&gt;" used by ConfiguracaoTef.
        /// </summary>
        public static string _CdTef = string.Empty;
        public static string _DsTef = string.Empty;
        public static string _DsRede = string.Empty;

        /// <summary>
        /// Owner window for the dialogs. ExibirComprovante casts it to Form, and a failing cast
        /// there is swallowed, so no receipt window is shown.
        /// </summary>
        public static IWin32Window _Me;
        /// <summary>
        /// Cache of active managers, passed by ref from VerTEF to SelecionarTef. Once it holds rows
        /// it is reused instead of querying again.
        /// </summary>
        public static System.Data.DataTable _dtTEF = null;
        public static string _Terminal = string.Empty;
        /// <summary>
        /// Receipt window opened by ExibirComprovante. Each cancellation method disposes it and
        /// sets it back to null in its finally block, so the window does not outlive that call.
        /// </summary>
        public static wfrmMsgDisplay.frmMsgDisplay _oDisplay = null;
        /// <summary>
        /// Fills oTrn with request folder, response folder, transaction file name and timeout for
        /// the current manager, skipping the reads when bLeuBanco is already set. Returns true only
        /// when all three paths end up non-empty. On a false result, or on an exception, the
        /// finally block nulls the caller's reference. Callers touch oTrn only inside their true
        /// branch.
        /// </summary>
        private static bool ConfiguracaoTef(ref clsTransacao oTrn)
        {
            bool bRet = false;
            try
            {
                // A null argument is replaced by a new clsTransacao, so callers may pass nothing
                // and still receive a loaded object.
                if (oTrn == null) oTrn = new clsTransacao();
                if (!oTrn.bLeuBanco)
                {
                    string sTimer = string.Empty;
                    // The timeout goes through the configuration call as text, starting from the
                    // object's current iTimeOut.
                    sTimer = oTrn.iTimeOut.ToString();

                    // Each value is passed by ref, starting from the caller's default, and
                    // whatever ProPublicas.Configuracao leaves in it is used. All four reads use
                    // the same section name, so changing _DsTef changes where every value comes
                    // from.
                    ProPublicas.Configuracao(null, ("TEF " + _DsTef).Trim(), "Req", ref oTrn.sPathReq, ProPublicas.ConfiguracaoEnum.Arquivo, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW");
                    ProPublicas.Configuracao(null, ("TEF " + _DsTef).Trim(), "Resp", ref oTrn.sPathResp, ProPublicas.ConfiguracaoEnum.Arquivo, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW");
                    ProPublicas.Configuracao(null, ("TEF " + _DsTef).Trim(), "Arquivo", ref oTrn.sFileTrn, ProPublicas.ConfiguracaoEnum.Arquivo, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW");
                    ProPublicas.Configuracao(null, ("TEF " + _DsTef).Trim(), "Timer", ref sTimer, ProPublicas.ConfiguracaoEnum.Arquivo, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "RW");
                    // A timer that is not an integer is replaced by "90" and written back with
                    // mode "W", so later reads find a number. For example, a stored "abc" becomes
                    // 90 in both the store and iTimeOut.
                    if (!Publicas.objAUX.TestNumeroInt(sTimer))
                    {
                        sTimer = "90";
                        ProPublicas.Configuracao(null, ("TEF " + _DsTef).Trim(), "Timer", ref sTimer, ProPublicas.ConfiguracaoEnum.Arquivo, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "W");
                    }
                    oTrn.iTimeOut = Convert.ToInt32(sTimer);
                }

                // The flag is recomputed even when loading was skipped. If any of the three
                // strings is empty it becomes false, so the next call with this object loads
                // again.
                oTrn.bLeuBanco = (!string.IsNullOrEmpty(oTrn.sPathReq) && !string.IsNullOrEmpty(oTrn.sPathResp) && !string.IsNullOrEmpty(oTrn.sFileTrn));
                bRet = oTrn.bLeuBanco;
            }
            catch (System.Exception ex)
            {
                // The rethrown message ends with the method name in brackets, for example "Access
                // denied: [ConfiguracaoTef]".
                throw new System.Exception(GetMensagem(ex.Message + ": [%1]", "ConfiguracaoTef"));
            }
            finally
            {
                if(!bRet) oTrn = null;
            }
            return bRet;
        }
        /// <summary>
        /// Deletes a pending file and its receipt companion. The companion's path is the same path
        /// with every "pend_" replaced by "cpv_". Every exception, including one from a null
        /// argument, is swallowed, so cleanup never interrupts the caller.
        /// </summary>
        public static void DeletarArquivosFimTransacao(string sFile)
        {
            string sTmpFile = string.Empty;
            try
            {
                sTmpFile = sFile.Replace("pend_", "cpv_");
                if (File.Exists(sFile)) File.Delete(sFile);
                // When the path contains no "pend_", sTmpFile equals sFile, and this second check
                // finds nothing because the file was just deleted.
                if (File.Exists(sTmpFile)) File.Delete(sTmpFile);
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Shows the lines of the cpv_ receipt that matches a pend_ path in a window that does not
        /// block the caller. Nothing opens when the path is empty or the receipt file is missing.
        /// </summary>
        private static void ExibirComprovante(string sFile)
        {
            // Cleared first, so after the call _oDisplay is non-null only if this call created the
            // window.
            _oDisplay = null;
            try
            {
                if (!string.IsNullOrEmpty(sFile))
                {
                    sFile = sFile.Replace("pend_", "cpv_");
                    if (File.Exists(sFile))
                    {
                        _oDisplay = new wfrmMsgDisplay.frmMsgDisplay((Form)_Me);
                        _oDisplay.LayOut("0");
                        _oDisplay.rtbMsg.Clear();
                        _oDisplay.rtbMsg.Lines = File.ReadAllLines(sFile);
                        // Show, not ShowDialog, so control returns at once and the caller's
                        // Executar runs while the receipt stays visible.
                        _oDisplay.Show(_Me);
                    }
                }
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Replaces every "%1" in sMsg with sArg and trims trailing whitespace. A null sMsg yields
        /// an empty string, and a null sArg removes the "%1" marker. Example: ("%1: timeout",
        /// "GetTEF") gives "GetTEF: timeout".
        /// </summary>
        private static string GetMensagem(string sMsg, string sArg)
        {
            if (string.IsNullOrEmpty(sMsg)) sMsg = string.Empty;

            return sMsg.Replace("%1", sArg).TrimEnd();
        }

        /// <summary>
        /// Chooses one row of dtTEFs and copies its cod_tef, dsc_tef and dsc_descricao into the
        /// static selection fields. A null or empty table returns false and leaves the fields
        /// unchanged.
        /// </summary>
        private static bool GetTEF(System.Data.DataTable dtTEFs)
        {
            wfrmBrowse.frmBrowse oBrw = null;
            bool bRet = false;
            int iRowSel = -1;
            try
            {
                if (dtTEFs != null && (dtTEFs.Rows.Count > 0))
                {
                    // Starts at the last index. With one row this is 0: the dialog is skipped and
                    // row 0 is selected directly. With three rows it is 2, which is greater than
                    // 0, so the operator is asked.
                    iRowSel = (dtTEFs.Rows.Count - 1);
                    if (iRowSel > 0)
                    {
                        oBrw = new wfrmBrowse.frmBrowse();
                        oBrw.Text = "Selecione o TEF";
                        oBrw.sTpBrowse = "TEF";
                        oBrw.dtGrid = dtTEFs;
                        // Any result other than OK sets -1, so nothing is copied and the earlier
                        // selection stays as it was.
                        if (oBrw.ShowDialog(_Me) == DialogResult.OK)
                            iRowSel = oBrw.iRowSel;
                        else
                            iRowSel = -1;
                    }

                    if (iRowSel >= 0)
                    {
                        _CdTef = dtTEFs.Rows[iRowSel]["cod_tef"].ToString();
                        _DsTef = dtTEFs.Rows[iRowSel]["dsc_tef"].ToString();
                        _DsRede = dtTEFs.Rows[iRowSel]["dsc_descricao"].ToString();
                        bRet = true;
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem("%1: " + ex.Message, "GetTEF"));
            }
            finally
            {
                // The dialog is disposed on every path, including when reading a column throws.
                if (oBrw != null) oBrw.Dispose();
            }
            return bRet;
        }
        /// <summary>
        /// Loads managers with status "A" through ProPublicas.GetTable. Returns true only for a
        /// table with at least one row. dtTEFs is nulled first, so a failing query leaves the
        /// caller with null rather than an older table.
        /// </summary>
        private static bool GetTEFAtivos(ref System.Data.DataTable dtTEFs)
        {
            var lstParam = new List<string>();
            var lstValor = new List<object>();
            var sSql = string.Empty;
            var bRet = false;

            dtTEFs = null;
            try
            {
                // Parameter names and values are matched by position, so each name must be added
                // together with its value and in the same order. The store code goes in as null.
                lstParam.Add("@codloja");
                lstValor.Add(null);
                lstParam.Add("@statustef");
                lstValor.Add("A");
                dtTEFs = ProPublicas.GetTable(StringConexao.SelectGerenciadorTEF("S;"), lstParam, lstValor, ref sSql);
                bRet = (dtTEFs != null && (dtTEFs.Rows.Count > 0));
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem(ex.Message + ": [%1]", "GetTEFAtivos"));
            }
            return bRet;
        }
        /// <summary>
        /// Returns a new random GUID in its default 36-character hyphenated form. The PIX methods
        /// feed it, with the company CNPJ and the configured secret key, into
        /// clsComunicarMatera.GetHASH.
        /// </summary>
        public static string GetUUID()
        {
            string _uuid = "";
            try
            {
                _uuid = Guid.NewGuid().ToString();
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem("%1: " + ex.Message, "GetUUID"));
            }
            return _uuid;
        }
        /// <summary>
        /// Queries active managers only when the table passed in is null or empty, then hands the
        /// choice to GetTEF. Because dtTEFs is passed by ref, a fresh query result is stored in the
        /// caller's variable; for VerTEF that is _dtTEF.
        /// </summary>
        private static bool SelecionarTef(ref string sMsgRet, ref System.Data.DataTable dtTEFs)
        {
            bool bRet = false;
            try
            {
                sMsgRet = string.Empty;
                // With no active manager the method sets the operator message and returns false
                // before any dialog is shown.
                if (dtTEFs == null || (dtTEFs.Rows.Count <= 0)) if (!GetTEFAtivos(ref dtTEFs)) { sMsgRet = "Não Existe(m) Gerenciador(es) TEF(s) Ativo(s) !"; return bRet; }
                bRet = GetTEF(dtTEFs);
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem("%1: " + ex.Message, "SelecionarTef"));
            }
            return bRet;
        }

        /// <summary>
        /// Wrapper around GetTEFAtivos for outside callers. It always queries again and never
        /// changes the selected manager. Errors come back in sMsg, for example "TEFAtivos:
        /// &lt;error&gt;: [GetTEFAtivos]", with false returned and dtTEFs null, instead of being
        /// thrown.
        /// </summary>
        public static bool TEFAtivos(ref string sMsg, ref System.Data.DataTable dtTEFs)
        {
            bool bRet = false;
            dtTEFs = null;
            try
            {
                sMsg = string.Empty;
                bRet = GetTEFAtivos(ref dtTEFs);
            }
            catch (System.Exception ex)
            {
                sMsg = GetMensagem("%1: " + ex.Message, "TEFAtivos");
            }
            return bRet;
        }
        /// <summary>
        /// Returns true for a request that is not null and has a value above zero. Otherwise it
        /// throws, so it never returns false. The catch rethrows unchanged, so the message names
        /// the failing field, for example "Valor da Transacao Invalido:
        /// clsVenderCartao-&gt;dVlrTrn".
        /// </summary>
        public static bool ValidarDadosVenderCartao(clsVenderCartao poCTR)
        {
            bool bRet = false;
            try
            {
                if (poCTR == null) throw new System.Exception(GetMensagem("Parametro Invalido [%1]", "clsVenderCartao"));
                if (poCTR._dVlrTrn <= 0.00) throw new System.Exception(GetMensagem("Valor da Transacao Invalido: %1", "clsVenderCartao->dVlrTrn"));

                bRet = true;
            }
            catch (System.Exception)
            {
                throw;
            }
            return bRet;
        }
        /// <summary>
        /// Returns true at once when a manager code is already stored. Otherwise it runs the
        /// selection, which may query the database and show a dialog. Once a manager is chosen,
        /// _CdTef keeps it for later calls. Wrapped messages stack the method names, for example
        /// "VerTEF: SelecionarTef: &lt;db error&gt;: [GetTEFAtivos]".
        /// </summary>
        public static bool VerTEF(ref string sMsg)
        {
            bool bRet = false;
            try
            {
                sMsg = string.Empty;
                bRet = !string.IsNullOrEmpty(_CdTef);
                if (!bRet) if (SelecionarTef(ref sMsg, ref _dtTEF)) bRet = true;
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem("%1: " + ex.Message, "VerTEF"));
            }

            return bRet;
        }

        /// <summary>
        /// Moves sFile within its folder to the first free name of the form pend_NN_&lt;name&gt;,
        /// trying NN from 00 to 20 (21 names), and updates sFile to the new path. Returns false
        /// without moving anything when all 21 names exist. Example: for c:\r\intpos.001 with
        /// pend_00 already taken, the file becomes c:\r\pend_01_intpos.001 and the receipt goes to
        /// c:\r\cpv_01_intpos.001.
        /// </summary>
        internal static bool RenomearParaPendente(ref string sFile, List<string> lstComprovante)
        {
            bool bRet = false;
            try
            {
                string sTmpFile = string.Empty;
                string sNovaFile = string.Empty;
                string sPath = string.Empty;
                sPath = Path.GetDirectoryName(sFile);
                sNovaFile = Path.GetFileName(sFile);

                for (int i = 0; i <= 20; i++)
                {
                    // PadLeft gives two digits: 7 becomes "07", and 10 to 20 are unchanged.
                    sTmpFile = "pend_" + i.ToString().PadLeft(2, '0') + "_" + sNovaFile;
                    sTmpFile = Path.Combine(sPath, sTmpFile);
                    if (!File.Exists(sTmpFile))
                    {
                        File.Move(sFile, sTmpFile);
                        sFile = sTmpFile;
                        bRet = true;

                        // A null receipt list still renames the file; only the cpv_ companion is
                        // skipped.
                        if (lstComprovante == null) break;
                        // AppendAllLines creates the receipt file if it is missing and appends to
                        // it otherwise. ExibirComprovante and DeletarArquivosFimTransacao later
                        // find it through the same "pend_" to "cpv_" replacement.
                        File.AppendAllLines(sTmpFile.Replace("pend_", "cpv_"), lstComprovante);
                        break;
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw new System.Exception(GetMensagem("%1: " + ex.Message, "RenomearParaPendente"));
            }
            return bRet;
        }
        #region " ConvCard ( User ) "
        /// <summary>
        /// Runs the ADM function through clsConvCardTxt. clsResult is replaced at entry, so the
        /// caller always receives a new object. When configuration fails nothing runs and clsResult
        /// stays as it was just built, with no message set here.
        /// </summary>
        public static void exConvCardTxtAdministrativo(ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsConvCardTxt();
                var oTRN = new clsTransacao();
                // These file name and folder values are the starting values given to
                // ConfiguracaoTef, which passes them by ref to the configuration store.
                oTRN.sFileTrn = "crtsol.001";
                oTRN.sPathReq = "c:\\ger_convenio\\tx\\";
                oTRN.sPathResp = "c:\\ger_convenio\\rx\\";

                // Every setting is copied into the client only after configuration succeeds,
                // because ConfiguracaoTef nulls oTRN when it fails.
                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.Executar(clsConvCardTxt.TEF_Funcoes.ADM, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                // Failures are recorded in clsResult under code 990002 instead of being thrown to
                // the caller.
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exConvCardTxtAdministrativo");
            }
        }
        /// <summary>
        /// Cancels an earlier transaction with CNC. Its fiscal document, value, acquirer network,
        /// NSU and receipt date and time are copied into the request fields, and its saved receipt
        /// is shown while the cancellation runs. The receipt window is disposed in finally whether
        /// the call succeeds or fails.
        /// </summary>
        public static void exConvCardTxtCancelamento(ref clsRetornoComprovante clsResult, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsConvCardTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "crtsol.001";
                oTRN.sPathReq = "c:\\ger_convenio\\tx\\";
                oTRN.sPathResp = "c:\\ger_convenio\\rx\\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    // ToString uses the current culture, so the decimal separator in this field
                    // follows the machine's settings.
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    oCC.s022_000 = clsDadosTrn._TEFDataComprovante;
                    oCC.s023_000 = clsDadosTrn._TEFHoraComprovante;

                    // The receipt is opened before Executar, so the operator can see it during the
                    // cancellation.
                    ExibirComprovante(clsDadosTrn._FileTrn);
                    oCC.Executar(clsConvCardTxt.TEF_Funcoes.CNC, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exConvCardTxtCancelamento");
            }
            finally 
            {
                if (_oDisplay != null)
                {
                    _oDisplay.Dispose();
                    _oDisplay = null;
                }
            }
        }
        /// <summary>
        /// Ends an earlier transaction through clsConvCardTxt. It copies the same identifying
        /// fields as the cancellation, except for the receipt date and time.
        /// </summary>
        public static void exConvCardTxtFimTransacao(ref clsRetornoComprovante clsResult, bool bConfirmar, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsConvCardTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "crtsol.001";
                oTRN.sPathReq = "c:\\ger_convenio\\tx\\";
                oTRN.sPathResp = "c:\\ger_convenio\\rx\\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    // Confirm and undo carry the control code of the earlier transaction in place
                    // of the receipt date and time used by the cancellation. bConfirmar selects
                    // CNF, and false selects NCN.
                    oCC.s027_000 = clsDadosTrn._TEFCodigoControle;

                    oCC.Executar(bConfirmar ? clsConvCardTxt.TEF_Funcoes.CNF : clsConvCardTxt.TEF_Funcoes.NCN, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exConvCardTxtFimTransacao");
            }
        }
        /// <summary>
        /// Runs the client's pending-transaction handling. The result is preset with code 800020
        /// and the method name before anything runs, so that preset is what returns when
        /// configuration fails. Otherwise the object from ExecutarPendente replaces it.
        /// lstPendentes is passed by ref, so the client may replace the caller's list.
        /// </summary>
        public static clsRetornoComprovante exConvCardTxtPendente(ref List<clsRetornoComprovante> lstPendentes, wfrmAguarde.frmAguarde oAlert)
        {
            clsConvCardTxt oCC;
            var clsRetorno = new clsRetornoComprovante();
            clsTEF.SetMensagem(ref clsRetorno, "800020", "exConvCardTxtPendente", "");
            try
            {
                oCC = new clsConvCardTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "crtsol.001";
                oTRN.sPathReq = "c:\\ger_convenio\\tx\\";
                oTRN.sPathResp = "c:\\ger_convenio\\rx\\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    clsRetorno = oCC.ExecutarPendente(ref lstPendentes);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsRetorno, "990002", "%1: " + ex.Message, "exConvCardTxtPendente");
            }
            return clsRetorno;
        }
        /// <summary>
        /// Starts a card sale (CRT) through clsConvCardTxt from the caller's sale request. clsCRT
        /// is taken by ref but only read here.
        /// </summary>
        public static void exConvCardTxtVenderCartao(ref clsVenderCartao clsCRT, ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsConvCardTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "crtsol.001";
                oTRN.sPathReq = "c:\\ger_convenio\\tx\\";
                oTRN.sPathResp = "c:\\ger_convenio\\rx\\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    // Set only when the amount still to receive is greater than zero. For example,
                    // 0 leaves it false.
                    oCC._bCNFAutomatico = (clsCRT._dVlrAReceber > 0);

                    oCC.s002_000 = clsCRT._sDocFiscVinc;
                    oCC.s003_000 = clsCRT._dVlrTrn.ToString();
                    oCC.s004_000 = clsCRT._sMoeda;

                    // The product list goes in s040_XXX. The sale methods for the other two
                    // clients set s210_084 instead.
                    oCC.s040_XXX = clsCRT._lstProdutos;

                    oCC.Executar(clsConvCardTxt.TEF_Funcoes.CRT, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exConvCardTxtVenderCartao");
            }
        }
        #endregion

        #region " Gerenciador Padrao ( User ) "
        /// <summary>
        /// Same flow as exConvCardTxtAdministrativo, using clsGerenciadorPadraoTxt and intpos.001
        /// as the default file name.
        /// </summary>
        public static void exGerenciadorPadraoTxtAdministrativo(ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsGerenciadorPadraoTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\paygo\req\";
                oTRN.sPathResp = @"c:\paygo\resp\";

                oTRN.sPathReq = @"c:\tef_dial\req\";
                oTRN.sPathResp = @"c:\tef_dial\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.Executar(clsGerenciadorPadraoTxt.TEF_Funcoes.ADM, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exGerenciadorPadraoTxtAdministrativo");
            }
        }
        /// <summary>
        /// Same flow as exConvCardTxtCancelamento, using clsGerenciadorPadraoTxt. The receipt is
        /// shown before CNC runs and is disposed in finally.
        /// </summary>
        public static void exGerenciadorPadraoTxtCancelamento(ref clsRetornoComprovante clsResult, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsGerenciadorPadraoTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\paygo\req\";
                oTRN.sPathResp = @"c:\paygo\resp\";

                oTRN.sPathReq = @"c:\tef_dial\req\";
                oTRN.sPathResp = @"c:\tef_dial\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    // Culture-dependent conversion, as in the other clients.
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    oCC.s022_000 = clsDadosTrn._TEFDataComprovante;
                    oCC.s023_000 = clsDadosTrn._TEFHoraComprovante;

                    ExibirComprovante(clsDadosTrn._FileTrn);
                    oCC.Executar(clsGerenciadorPadraoTxt.TEF_Funcoes.CNC, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exGerenciadorPadraoTxtCancelamento");
            }
            finally 
            {
                if (_oDisplay != null)
                {
                    _oDisplay.Dispose();
                    _oDisplay = null;
                }
            }
        }
        /// <summary>
        /// Confirms (CNF) or undoes (NCN) an earlier transaction through clsGerenciadorPadraoTxt,
        /// sending its control code in s027_000.
        /// </summary>
        public static void exGerenciadorPadraoTxtFimTransacao(ref clsRetornoComprovante clsResult, bool bConfirmar, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsGerenciadorPadraoTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\paygo\req\";
                oTRN.sPathResp = @"c:\paygo\resp\";

                oTRN.sPathReq = @"c:\tef_dial\req\";
                oTRN.sPathResp = @"c:\tef_dial\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    oCC.s027_000 = clsDadosTrn._TEFCodigoControle;

                    oCC.Executar(bConfirmar ? clsGerenciadorPadraoTxt.TEF_Funcoes.CNF : clsGerenciadorPadraoTxt.TEF_Funcoes.NCN, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exGerenciadorPadraoTxtFimTransacao");
            }
        }
        /// <summary>
        /// Pending-transaction handling through clsGerenciadorPadraoTxt. The preset 800020 result
        /// is returned when configuration fails.
        /// </summary>
        public static clsRetornoComprovante exGerenciadorPadraoTxtPendente(ref List<clsRetornoComprovante> lstPendentes, wfrmAguarde.frmAguarde oAlert)
        {
            clsGerenciadorPadraoTxt oCC;
            var clsRetorno = new clsRetornoComprovante();
            clsTEF.SetMensagem(ref clsRetorno, "800020", "exGerenciadorPadraoTxtPendente", "");
            try
            {
                oCC = new clsGerenciadorPadraoTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\paygo\req\";
                oTRN.sPathResp = @"c:\paygo\resp\";

                oTRN.sPathReq = @"c:\tef_dial\req\";
                oTRN.sPathResp = @"c:\tef_dial\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    clsRetorno = oCC.ExecutarPendente(ref lstPendentes);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsRetorno, "990002", "%1: " + ex.Message, "exGerenciadorPadraoTxtPendente");
            }
            return clsRetorno;
        }
        /// <summary>
        /// Card sale through clsGerenciadorPadraoTxt. Automatic confirmation is turned on only when
        /// the amount still to receive is above zero.
        /// </summary>
        public static void exGerenciadorPadraoTxtVenderCartao(ref clsVenderCartao clsCRT, ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsGerenciadorPadraoTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\paygo\req\";
                oTRN.sPathResp = @"c:\paygo\resp\";

                oTRN.sPathReq = @"c:\tef_dial\req\";
                oTRN.sPathResp = @"c:\tef_dial\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC._bCNFAutomatico = (clsCRT._dVlrAReceber > 0);

                    oCC.s002_000 = clsCRT._sDocFiscVinc;
                    oCC.s003_000 = clsCRT._dVlrTrn.ToString();
                    oCC.s004_000 = clsCRT._sMoeda;

                    // This client gets _sNomeSHVR in s210_084 instead of the product list.
                    oCC.s210_084 = clsCRT._sNomeSHVR;

                    oCC.Executar(clsGerenciadorPadraoTxt.TEF_Funcoes.CRT, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exGerenciadorPadraoTxtVenderCartao");
            }
        }
        #endregion

        #region " PIX ( User ) "
        /// <summary>
        /// Lets the operator pick an administrative function from clsPIX_Matera.TEF_Funcoes_Adm,
        /// listed in declaration order, and then runs it. This path uses GetConfiguracao, not
        /// ConfiguracaoTef, and builds a new UUID and hash before each call. The selection form is
        /// disposed in finally.
        /// </summary>
        public static void exPIXAdministrativo(ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            FormSelecionar FormSelecionar = null;
            clsResult = new clsRetornoComprovante();
            try
            {
                FormSelecionar = new FormSelecionar();
                FormSelecionar.Ordenar = FormSelecionar.enumOrdenar.Original;
                FormSelecionar.ListaEnum = typeof(clsPIX_Matera.TEF_Funcoes_Adm);
                // Modal, with oAlert as owner, so the code below runs only after the operator
                // closes the list.
                FormSelecionar.ShowDialog(oAlert);
                // Any CodigoLista of -1 or lower counts as abandoned. Other values are cast
                // straight to the enum, so the form must return enum values.
                if (FormSelecionar.CodigoLista > -1)
                {
                    var oCC = new clsPIX_Matera();
                    // When the configuration cannot be read, GetConfiguracao receives clsResult by
                    // ref and nothing else runs.
                    if (oCC.GetConfiguracao(ref oCC.oCFG, ref clsResult))
                    {
                        oCC._oAlert = oAlert;
                        oCC._DsRede = _DsRede;

                        oCC.UUID = GetUUID();
                        // The UUID must be set before the hash, since the hash is built from the
                        // company CNPJ, this UUID and the configured secret key.
                        oCC.HASH = clsComunicarMatera.GetHASH(Publicas.drEmpresa["NRO_CNPJ"].ToString(), oCC.UUID, oCC.oCFG.SecretKey);

                        oCC.ExecutarADM((clsPIX_Matera.TEF_Funcoes_Adm)FormSelecionar.CodigoLista, ref clsResult);
                    }
                }
                else
                {
                    // Closing the list without a choice is reported with code 800020 and no
                    // exception.
                    clsTEF.SetMensagem(ref clsResult, "800020", "Abandonado Pelo Operador", "");
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exPIXAdministrativo");
            }
            finally
            {
                if (FormSelecionar != null) { FormSelecionar.Dispose(); FormSelecionar = null; }
            }
        }
        /// <summary>
        /// Runs CadastrarContas directly, without the selection form, after loading the PIX
        /// configuration. An empty hash throws, and the catch turns that into the 990002 message in
        /// clsResult.
        /// </summary>
        public static void exPIXCadastrarContas(ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsPIX_Matera();
                if (oCC.GetConfiguracao(ref oCC.oCFG, ref clsResult))
                {
                    oCC._oAlert = oAlert;
                    oCC._DsRede = _DsRede;

                    oCC.oCFG.SecretKey = "SECRET_KEY_PLACEHOLDER";
                    oCC.UUID = GetUUID();
                    oCC.HASH = clsComunicarMatera.GetHASH(Publicas.drEmpresa["NRO_CNPJ"].ToString(), oCC.UUID, oCC.oCFG.SecretKey);
                    if (string.IsNullOrEmpty(oCC.HASH)) { throw new Exception("Erro ao Gerar Código HASH !"); }

                    oCC.ExecutarADM(clsPIX_Matera.TEF_Funcoes_Adm.CadastrarContas, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exPIXCadastrarContas");
            }
        }
        #endregion

        #region " SITEF ( User ) "
        /// <summary>
        /// Administrative call through clsSitefTxt. The default folders and file name go through
        /// ConfiguracaoTef as for the other file-based clients.
        /// </summary>
        public static void exSitefTxtAdministrativo(ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsSitefTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\client\req\";
                oTRN.sPathResp = @"c:\client\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.Executar(clsSitefTxt.TEF_Funcoes.ADM, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exSitefTxtAdministrativo");
            }
        }
        /// <summary>
        /// Cancellation (CNC) through clsSitefTxt. The earlier transaction's receipt is shown
        /// during the call and disposed in finally.
        /// </summary>
        public static void exSitefTxtCancelamento(ref clsRetornoComprovante clsResult, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsSitefTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\client\req\";
                oTRN.sPathResp = @"c:\client\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    oCC.s022_000 = clsDadosTrn._TEFDataComprovante;
                    oCC.s023_000 = clsDadosTrn._TEFHoraComprovante;

                    ExibirComprovante(clsDadosTrn._FileTrn);
                    oCC.Executar(clsSitefTxt.TEF_Funcoes.CNC, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exSitefTxtCancelamento");
            }
            finally
            {
                if (_oDisplay != null)
                {
                    _oDisplay.Dispose();
                    _oDisplay = null;
                }
            }
        }
        /// <summary>
        /// Confirms (CNF) or undoes (NCN) an earlier transaction through clsSitefTxt, sending its
        /// control code instead of the receipt date and time.
        /// </summary>
        public static void exSitefTxtFimTransacao(ref clsRetornoComprovante clsResult, bool bConfirmar, clsRetornoComprovante clsDadosTrn, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsSitefTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\client\req\";
                oTRN.sPathResp = @"c:\client\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC.s002_000 = clsDadosTrn._TEFDocumentoFiscal;
                    oCC.s003_000 = clsDadosTrn._dVlrTrn.ToString();
                    oCC.s010_000 = clsDadosTrn._TEFRedeAdquirente;
                    oCC.s012_000 = clsDadosTrn._NSU;
                    oCC.s027_000 = clsDadosTrn._TEFCodigoControle;

                    oCC.Executar(bConfirmar ? clsSitefTxt.TEF_Funcoes.CNF : clsSitefTxt.TEF_Funcoes.NCN, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exSitefTxtFimTransacao");
            }
        }
        /// <summary>
        /// Pending-transaction handling through clsSitefTxt. When configuration fails, the preset
        /// result with code 800020 and the method name is returned.
        /// </summary>
        public static clsRetornoComprovante exSitefTxtPendente(ref List<clsRetornoComprovante> lstPendentes, wfrmAguarde.frmAguarde oAlert)
        {
            clsSitefTxt oCC;
            var clsRetorno = new clsRetornoComprovante();
            clsTEF.SetMensagem(ref clsRetorno, "800020", "exSitefTxtPendente", "");
            try
            {
                oCC = new clsSitefTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\client\req\";
                oTRN.sPathResp = @"c:\client\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    clsRetorno = oCC.ExecutarPendente(ref lstPendentes);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsRetorno, "990002", "%1: " + ex.Message, "exSitefTxtPendente");
            }
            return clsRetorno;
        }
        /// <summary>
        /// Card sale through clsSitefTxt, with the same rule for automatic confirmation and the
        /// same fields as exGerenciadorPadraoTxtVenderCartao.
        /// </summary>
        public static void exSitefTxtVenderCartao(ref clsVenderCartao clsCRT, ref clsRetornoComprovante clsResult, wfrmAguarde.frmAguarde oAlert)
        {
            clsResult = new clsRetornoComprovante();
            try
            {
                var oCC = new clsSitefTxt();
                var oTRN = new clsTransacao();
                oTRN.sFileTrn = "intpos.001";
                oTRN.sPathReq = @"c:\client\req\";
                oTRN.sPathResp = @"c:\client\resp\";

                if (ConfiguracaoTef(ref oTRN))
                {
                    oCC._oAlert = oAlert;
                    oCC._sPathReq = oTRN.sPathReq;
                    oCC._sPathResp = oTRN.sPathResp;
                    oCC._sFileTrn = oTRN.sFileTrn;
                    oCC._iTimeOut = oTRN.iTimeOut;
                    oCC._DsRede = _DsRede;

                    oCC._bCNFAutomatico = (clsCRT._dVlrAReceber > 0);

                    oCC.s002_000 = clsCRT._sDocFiscVinc;
                    oCC.s003_000 = clsCRT._dVlrTrn.ToString();
                    oCC.s004_000 = clsCRT._sMoeda;

                    oCC.s210_084 = clsCRT._sNomeSHVR;

                    oCC.Executar(clsSitefTxt.TEF_Funcoes.CRT, ref clsResult);
                }
            }
            catch (System.Exception ex)
            {
                clsTEF.SetMensagem(ref clsResult, "990002", "%1: " + ex.Message, "exSitefTxtVenderCartao");
            }
        }
        #endregion

        #region " LOG ( User ) "
        /// <summary>
        /// Appends one line to a log file in a LOGTEF folder under the current working directory,
        /// creating the folder when needed. Text that is empty or only whitespace writes nothing. A
        /// null text throws at Trim, and that exception, like every other failure here, is
        /// swallowed, so logging never interrupts the caller.
        /// </summary>
        public static void CriaLog(string sCodLog, string sTerminal, string stxtLog)
        {
            Data oData;
            string sPath, sFile;
            StreamWriter swLog = null;

            try
            {
                oData = new Data();
                sPath = string.Empty;
                sFile = string.Empty;

                if (!string.IsNullOrEmpty(stxtLog.Trim()))
                {
                    sPath = Path.Combine(Environment.CurrentDirectory, "LOGTEF");
                    if (!Directory.Exists(sPath)) Directory.CreateDirectory(sPath);

                    sFile = oData.DToS(DateTime.Now);
                    // The name is sCodLog, "_", six characters of Data.DToS output starting at
                    // index 2, ".", and sTerminal passed through PadL with width 3 and '0'. An
                    // output shorter than eight characters makes Substring throw, and nothing is
                    // logged.
                    sFile = sCodLog + "_" + sFile.Substring(2, 6) + "." + Publicas.objSTR.PadL(sTerminal, 3, '0');
                    sFile = Path.Combine(sPath, sFile);
                    // The second argument true opens the file for append, so one file gathers
                    // every line with the same name.
                    swLog = new StreamWriter(sFile, true);
                    swLog.WriteLine(stxtLog);
                }
            }
            catch (System.Exception)
            {
            }
            finally
            {
                // Closing in finally releases the file even when WriteLine fails.
                if (swLog != null) swLog.Close();
            }
        }
        #endregion
    }
}
