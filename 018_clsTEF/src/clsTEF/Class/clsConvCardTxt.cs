/*
 * Runs card-payment operations by exchanging text files with an external TEF client, where each
 * line of a file is a field key, " = ", and a value. Executar builds the request with
 * MontarString, writes it with CriarArquivo, and waits for a ".ok" status file through EsperarSTS.
 * Then EsperarArquivo and LerRetorno wait for the reply file of the same name and parse it into a
 * clsRetornoComprovante. Every step reports through the shared _Resultado and _Mensagem fields,
 * which later steps overwrite, so each caller saves, resets or copies them at fixed points.
 * Replies that yield receipt lines are kept as files for ExecutarPendente to rescan, and can be
 * confirmed right away by CNF_Automatico.
 */
using Auxiliares;
using System;
using System.Collections;
using System.Linq;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.IO;

namespace clsTEF.Class
{
    public class clsConvCardTxt
    {
        /// <summary>
        /// The trimmed 009-000 reply value that LerRetorno treats as approval. A reply without
        /// 009-000 leaves the code as "" and counts as a refusal.
        /// </summary>
        const string cstCdTefOk = "0";
        /// <summary>
        /// Separator used both to write request lines in MontarString and AtualizarCNF and to split
        /// reply lines in PreencherEstrutura, so writing and reading stay symmetric.
        /// </summary>
        const string cstSeparaCampos = " = ";
        const string cstMsgAbandonado = "(AC) Abandonado Pelo Operador [ESC]";
        const string cstMsgAbandonadoEspecial = "(AC) Abandonado Pelo Operador [ESP]";
        const string cstMsgTimeOut = "TEF não responde !";
        const string cstTimeOutLerArquivo = "Nao Foi Possivel Ler Arquivo de Resposta !";

        /// <summary>
        /// Waiting window shared by every step. Each wait sets its iTimeOut, sMsgPadrao and sTpMsg,
        /// calls Start, polls its bTimeOut and bCTRL_ALT_F9 flags, and calls Stop in a finally. It
        /// must be assigned before Executar, ExecutarPendente or CNF_Automatico is called.
        /// </summary>
        public wfrmAguarde.frmAguarde _oAlert;
        public IWin32Window _Me;
        public string _DsRede;

        /// <summary>
        /// One file name serves both folders: the request goes to _sPathReq plus this name, and the
        /// reply is expected at _sPathResp plus this name.
        /// </summary>
        public string _sFileTrn;
        public string _sPathReq;
        public string _sPathResp;
        /// <summary>
        /// Timeout given to the alert while waiting for the reply file. The status file wait uses a
        /// fixed 7 and the reply read uses a fixed 10 instead.
        /// </summary>
        public int _iTimeOut;
        /// <summary>
        /// When true, LerRetorno confirms a live CRT reply that needs confirmation at once through
        /// CNF_Automatico.
        /// </summary>
        public bool _bCNFAutomatico;
        /// <summary>
        /// EsperarArquivo sets this to 1 after its first wait when it is still 0, and leaves any
        /// other value unchanged.
        /// </summary>
        int _dNrTrn;
        string _s003_000;

        /// <summary>
        /// Request text built by MontarString and written by CriarArquivo. MontarString must run
        /// first, or CriarArquivo writes whatever text the previous request left.
        /// </summary>
        string sLine;
        /// <summary>
        /// Shared status text. Each wait loop sets it on abort or timeout, and SetMensagem copies
        /// it into the result.
        /// </summary>
        string _Mensagem;
        /// <summary>
        /// Shared status code. In this class "000000" means success, "000001" means a refusal or a
        /// finished scan step, "800010" means the default failure, a timeout or an abort, "800011"
        /// means a recovered file that needs nothing, and "990001" means an exception.
        /// </summary>
        string _Resultado;

        /// <summary>
        /// The request fields are named "s" plus the field key with "-" turned into "_", so
        /// s002_000 is written as 002-000. MontarString copies them according to the function, and
        /// LerRetorno falls back to them when the reply lacks the field.
        /// </summary>
        public string s002_000 { get; set; }
        public string s004_000 { get; set; }
        public string s010_000 { get; set; }
        public string s012_000 { get; set; }
        public string s022_000 { get; set; }
        public string s023_000 { get; set; }
        public string s027_000 { get; set; }
        public string s210_084 { get; set; }
        /// <summary>
        /// Product list that MontarString writes as numbered lines, one per product, under the key
        /// taken from this property's name.
        /// </summary>
        public List<clsVenderCartao.Produtos> s040_XXX { get; set; }

        /// <summary>
        /// Amount as a digit string with an implied two decimals. If FormatDec yields "12,50", the
        /// setter stores "1250", and LerRetorno later divides that by 100 to get 12.5.
        /// </summary>
        public string s003_000
        {
            get
            {
                return _s003_000;
            }
            set
            {
                _s003_000 = Publicas.objAUX.FormatDec(value, 2, true).Replace(",", "").Replace(".", "");
            }
        }

        public int dNrTrn
        {
            get
            {
                return this._dNrTrn;
            }
        }

        /// <summary>
        /// The name of each member is written as the 000-000 value and compared with the reply's
        /// 000-000. MontarString builds requests only for ADM, CNC, CRT, ICI, CNF and NCN; any
        /// other member falls to its default case.
        /// </summary>
        public enum TEF_Funcoes
        {
            Nenhum,
            ADM,
            ATV,
            CHQ,
            CNF,
            CRT,
            ICI,
            PENDENTE,
            PRE,
            CNC,
            NCN,
            CDP
        }

        /// <summary>
        /// One record type serves both requests and replies. Property names are the field keys with
        /// an "s" prefix and "_" in place of "-", which lets MontarString and PreencherEstrutura
        /// map between lines and properties by reflection.
        /// </summary>
        private class clsTxtArquivo
        {
            public string s000_000 { get; set; }
            public string s001_000 { get; set; }
            public string s001_999 { get; set; }
            public string s002_000 { get; set; }
            public string s003_000 { get; set; }
            public string s003_001 { get; set; }
            public string s009_000 { get; set; }
            public string s010_000 { get; set; }
            public string s011_000 { get; set; }
            public string s012_000 { get; set; }
            public string s013_000 { get; set; }
            public string s018_000 { get; set; }
            public string s022_000 { get; set; }
            public string s023_000 { get; set; }
            public string s028_000 { get; set; }
            /// <summary>
            /// Collects every 029-xxx receipt line in file order. Lines keyed 711, 713 or 715 are
            /// routed to s711_000 and similar names, which this type lacks, so they are dropped.
            /// </summary>
            public List<string> s029_000 { get; set; }
            public string s030_000 { get; set; }
            public string s031_000 { get; set; }
            public List<clsVenderCartao.Produtos> s040_XXX { get; set; }
            /// <summary>
            /// Set to "FIM" for each request. Because MontarString sorts properties by name, this
            /// is always the last line written.
            /// </summary>
            public string s999_999 { get; set; }
        }

        /// <summary>
        /// Runs one operation as a chain of steps, each guarded by &amp;&amp;, so the first step to
        /// return false skips the rest. CNF and NCN stop once the status file has appeared; all
        /// other functions also wait for the reply and parse it. clsResult is replaced with a new
        /// object, and the method returns true only when every step it ran returned true.
        /// </summary>
        public bool Executar(TEF_Funcoes enumFNC, ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            clsTxtArquivo oSTRResp;

            clsResult = new clsRetornoComprovante();
            // Default failure code, so a step that returns false without setting its own code
            // still reports a failure.
            _Resultado = "800010";
            _Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");
                oSTRResp = null;
                var sFileReq = Path.Combine(_sPathReq, _sFileTrn);
                var sFileResp = Path.Combine(_sPathResp, _sFileTrn);
                // MontarString also stamps the 001-000 id on oSTRResp, which LerRetorno uses to
                // match the reply to this request.
                bRetorno = MontarString(enumFNC, ref oSTRResp);
                bRetorno = bRetorno && CriarArquivo(sFileReq);
                if (enumFNC != TEF_Funcoes.CNF && enumFNC != TEF_Funcoes.NCN)
                {
                    bRetorno = bRetorno && EsperarArquivo(sFileResp);
                    // If MontarString failed, the && short-circuits, so oSTRResp.s001_000 is not
                    // read.
                    bRetorno = bRetorno && LerRetorno(sFileResp, oSTRResp.s001_000, ref clsResult);
                }
                else if (bRetorno)
                {
                    _Resultado = "000000";
                    _Mensagem = "";
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                _Resultado = "990001";
                _Mensagem = "Executar: " + ex.Message;
            }
            finally
            {
                // Runs on success, failure and exception alike, so the caller always gets the
                // final shared code and message in clsResult.
                clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Recovers reply files left from earlier runs. It checks the plain _sFileTrn name first,
        /// then pend_19_ down to pend_00_ (for example "pend_05_" plus the name), and reads each
        /// file that exists in PENDENTE mode, so the 001-000 id is not compared. Files needing
        /// confirmation are collected in lstPendentes, files needing nothing are deleted, and any
        /// other outcome stops the scan. The result of the last file handled is returned.
        /// </summary>
        public clsRetornoComprovante ExecutarPendente(ref List<clsRetornoComprovante> lstPendentes)
        {
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            List<string> _lsMsg = null;

            _Resultado = "000001";
            _Mensagem = "";
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");
                // Index 20 stands for the plain file name. Indexes 19 to 0 are the numbered
                // pending names, padded to two digits.
                for (int i = 20; i >= 0; i--)
                {
                    string sFile;
                    if (i == 20)
                    {
                        sFile = this._sFileTrn;
                    }
                    else
                    {
                        sFile = "pend_" + i.ToString().PadLeft(2, '0') + "_" + this._sFileTrn;
                    }
                    sFile = Path.Combine(this._sPathResp, sFile);
                    if (File.Exists(sFile))
                    {
                        // Each file starts with a fresh result and a reset code, so one file's
                        // outcome does not carry into the next.
                        clsResult = new clsRetornoComprovante();
                        _Resultado = "000001";
                        _Mensagem = "";
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";
                        LerRetorno(sFile, "PENDENTE", ref clsResult);
                        clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
                        if (clsResult._Resultado == "000000")
                        {
                            // Finalized only when the file's last 000-000 reads CNF.
                            // CNF_Automatico appends "000-000 = CNF" after confirming, and a later
                            // line with the same key overwrites the earlier one when the file is
                            // parsed.
                            clsResult._TrnFinalizado = clsResult._RequerConfirmacao && clsResult._Funcao == TEF_Funcoes.CNF.ToString();
                            if (clsResult._RequerConfirmacao)
                            {
                                if (null == lstPendentes)
                                {
                                    lstPendentes = new List<clsRetornoComprovante>();
                                }
                                // Tags the entry with the current TEF ids from clsPublicas, so the
                                // caller can tell which TEF each pending item belongs to.
                                clsResult._CdTef = clsPublicas._CdTef;
                                clsResult._DsTef = clsPublicas._DsTef;
                                clsResult._DsRede = clsPublicas._DsRede;
                                lstPendentes.Add(clsResult);
                            }
                            else
                            {
                                ApagarArquivo(clsResult._FileTrn);
                            }
                        }
                        else if (clsResult._Resultado == "800011")
                        {
                            // LerRetorno returns 800011 when the file needs nothing. The file is
                            // deleted here, and the code is reset to 000001 so 800011 does not
                            // reach the next file or the final result.
                            ApagarArquivo(sFile);
                            _Resultado = "000001";
                        }
                        else
                        {
                            // A timeout, an abort or another code ends the scan. The remaining
                            // lower-numbered files are left for a later call.
                            break;
                        }
                        // Cleared before the final SetMensagem, so the returned result does not
                        // carry the last file's 009-000 code or 030/031 text.
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";
                    }
                }
            }
            catch (Exception e)
            {
                _Resultado = "990001";
                _Mensagem = "Executar: " + e.Message;
            }
            finally
            {
                if (_lsMsg != null)
                {
                    clsResult._lsMsg = _lsMsg;
                }
                clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
            }

            return clsResult;
        }

        /// <summary>
        /// Appends sConteudo. With iSaltarLinhas above 0, it first adds that many empty strings and
        /// then the content only if the content is non-empty. For example,
        /// ("&lt;gui&gt;&lt;/gui&gt;", 4) adds four "" entries and then the tag.
        /// </summary>
        private void AddInList(List<string> lstStr, string sConteudo, int iSaltarLinhas)
        {
            if (lstStr == null)
            {
                lstStr = new List<string>();
            }
            if (iSaltarLinhas > 0)
            {
                for (int t = 1; t <= iSaltarLinhas; t++)
                {
                    lstStr.Add("");
                }
                if (!string.IsNullOrEmpty(sConteudo))
                {
                    lstStr.Add(sConteudo);
                }
            }
            else
            {
                lstStr.Add(sConteudo);
            }
        }

        /// <summary>
        /// Deletes a file, logging before and after. The second log checks whether the file still
        /// exists, so a delete that silently failed shows as access denied. Errors are logged
        /// rather than thrown, so cleanup never aborts the caller. Null or empty names are ignored,
        /// and File.Delete does not throw for a missing file.
        /// </summary>
        private void ApagarArquivo(string sFile)
        {
            try
            {
                if (!string.IsNullOrEmpty(sFile))
                {
                    clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, ">> Apagando Arquivo: " + sFile + Environment.NewLine);
                    File.Delete(sFile);
                    clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "<< " + (File.Exists(sFile) ? "Arquivo com Acesso Negado !" : "Arquivo Apagado") + Environment.NewLine);
                }
            }
            catch (Exception ex)
            {
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "ApagarArquivo-ERRO: " + ex.Message + Environment.NewLine);
            }
        }

        /// <summary>
        /// Appends one "key = value" line to a transaction file. Because PreencherEstrutura lets a
        /// later line overwrite an earlier one with the same key, appending "000-000 = CNF" makes
        /// the file read back as a confirmed transaction.
        /// </summary>
        private void AtualizarCNF(string sFile, string sCampo, string sConteudo)
        {
            string sTexto = string.Empty;
            sTexto = sCampo + cstSeparaCampos + sConteudo + Environment.NewLine;
            File.AppendAllText(sFile, sTexto);
        }

        /// <summary>
        /// Confirms a transaction right away. It copies the fiscal document, acquirer, NSU and
        /// control code into the request fields and runs Executar with CNF, which waits only for
        /// the status file. After success, or when no confirmation was needed, it marks the
        /// transaction finalized and appends the CNF marker to its file. It returns true when
        /// clsReult ends with code "000000".
        /// </summary>
        private bool CNF_Automatico(ref clsRetornoComprovante clsTrn)
        {
            bool bRetorno = false;
            clsRetornoComprovante clsReult = new clsRetornoComprovante();

            _Resultado = "800010";
            _Mensagem = string.Empty;
            clsReult._CdTEFRet = "";
            clsReult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");
                if (clsTrn._RequerConfirmacao)
                {
                    this.s002_000 = clsTrn._TEFDocumentoFiscal;
                    this.s010_000 = clsTrn._TEFRedeAdquirente;
                    this.s012_000 = clsTrn._NSU;
                    this.s027_000 = clsTrn._TEFCodigoControle;
                    // Executar overwrites _Resultado and _Mensagem, which is why LerRetorno saves
                    // and restores them around this call.
                    this.Executar(TEF_Funcoes.CNF, ref clsReult);
                }
                else
                {
                    // When no confirmation is required, success is assumed, so the file still gets
                    // the CNF marker and the transaction counts as finalized.
                    clsReult._Resultado = "000000";
                }
                if (clsReult._Resultado == "000000")
                {
                    clsTrn._TrnFinalizado = true;
                    this.AtualizarCNF(clsTrn._FileTrn, "000-000", TEF_Funcoes.CNF.ToString());
                }
            }
            catch (Exception ex)
            {
                _Resultado = "990001";
                _Mensagem = "CNF_Automatico: " + ex.Message;
            }
            finally
            {
                // Read before the SetMensagem below, so the return value reflects the code
                // Executar left in clsReult.
                bRetorno = clsReult._Resultado == "000000";
                clsTEF.SetMensagem(ref clsReult, _Resultado, _Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Returns a fixed value when the uppercased name contains the marker text. It returns ""
        /// otherwise, including for a null or empty name.
        /// </summary>
        private string CNPJCartao_Admin(string sNomeCrtAdm)
        {
            string sRetorno = "";
            if (!string.IsNullOrEmpty(sNomeCrtAdm))
            {
                sNomeCrtAdm = sNomeCrtAdm.ToUpper();
                if (sNomeCrtAdm.IndexOf("XXXXXXXXX") != -1)
                {
                    sRetorno = "60419645000195";
                }
            }

            return sRetorno;
        }

        /// <summary>
        /// Returns "1" for every input; sTpTransacao is not read.
        /// </summary>
        private string DebCred_Admin(string sTpTransacao)
        {
            return "1";
        }

        /// <summary>
        /// Uses the card or administrator name, falls back to the acquirer network when that name
        /// is null or empty, turns null into "", and trims the result.
        /// </summary>
        private string Descricao_Admin(clsRetornoComprovante oDados)
        {
            string sRetorno = string.IsNullOrEmpty(oDados._TEFNomeCartaoOuAdministradora) ? oDados._TEFRedeAdquirente : oDados._TEFNomeCartaoOuAdministradora;
            sRetorno = sRetorno ?? "";
            return sRetorno.Trim();
        }

        /// <summary>
        /// Writes the request and waits for the client's status file. The status file sits in the
        /// response folder and is named after the request without its extension plus ".ok", so
        /// "req.001" waits for "req.ok". Both files are deleted first, so a status file left from
        /// an earlier request is not taken as an acknowledgment. The wait lasts 7 timeout units.
        /// </summary>
        private bool CriarArquivo(string sFile)
        {
            bool bRetorno = false;
            try
            {
                _oAlert.Display("Aguarde (Criar Solicitacao)");
                var sFile_OK = Path.Combine(_sPathResp, Path.GetFileNameWithoutExtension(sFile) + ".ok");
                ApagarArquivo(sFile);
                ApagarArquivo(sFile_OK);
                File.WriteAllText(sFile, sLine);
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "AC >> " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine + sLine);
                bRetorno = EsperarSTS(sFile_OK, 7);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                // Rethrown with a prefix, so Executar's catch reports it as 990001 with this text.
                throw new Exception("(AC) Erro Ao Criar Arquivos de Solicitacao" + Environment.NewLine + ex.Message);
            }
            finally
            {
                // On failure or exception the request file is removed, so no unacknowledged
                // request stays in the folder.
                if (!bRetorno)
                {
                    ApagarArquivo(sFile);
                }                
            }

            return bRetorno;
        }

        /// <summary>
        /// Polls for the reply file every 10 ms and calls Application.DoEvents, so the waiting
        /// window keeps updating and its key and timer flags can change. The abort key is checked
        /// before the timeout, and the timeout before the file. A file found on a pass ends the
        /// loop after that pass's sleep.
        /// </summary>
        private bool EsperarArquivo(string sFile)
        {
            bool bRetorno = false;
            try
            {
                _oAlert.iTimeOut = _iTimeOut;
                _oAlert.sMsgPadrao = "Aguardando Resposta (ConvCard)";
                _oAlert.sTpMsg = "2";
                _oAlert.Start();
                while (!bRetorno)
                {
                    Application.DoEvents();
                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        _Mensagem = cstMsgAbandonadoEspecial;
                        break;
                    }
                    else if (_oAlert.bTimeOut)
                    {
                        _Mensagem = cstMsgTimeOut;
                        break;
                    }
                    else if (File.Exists(sFile))
                    {
                        bRetorno = true;
                    }
                    System.Threading.Thread.Sleep(10);
                }

                // Only an abort or a timeout sets a message, and in that case the code becomes
                // 800010 and the message is shown for half a second.
                if (!bRetorno)
                {
                    if (!string.IsNullOrEmpty(_Mensagem))
                    {
                        _Resultado = "800010";
                        _oAlert.Display(_Mensagem);
                        System.Threading.Thread.Sleep(500);
                    }
                }
                
                _dNrTrn = _dNrTrn == 0 ? _dNrTrn += 1 : _dNrTrn;
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("EsperarArquivo: " + ex.Message);
            }
            finally
            {
                // Stopped in finally, so the alert's timer ends even when the wait throws.
                _oAlert.Stop();
            }

            return bRetorno;
        }

        /// <summary>
        /// Works like EsperarArquivo but without the abort key and with a timeout given by the
        /// caller. On timeout it sets 800010 and the no-response message.
        /// </summary>
        private bool EsperarSTS(string sFile, int iTimeOut)
        {            
            bool bRetorno = false;

            _oAlert.sMsgPadrao = "Aguardando STS";
            _oAlert.Display(_oAlert.sMsgPadrao);
            _oAlert.iTimeOut = iTimeOut;
            _oAlert.sTpMsg = "2";
            _oAlert.Start();
            try
            {
                while (!bRetorno)
                {
                    Application.DoEvents();
                    if (_oAlert.bTimeOut)
                    {
                        _Resultado = "800010";
                        _Mensagem = cstMsgTimeOut;
                        _oAlert.Display(_Mensagem);
                        System.Threading.Thread.Sleep(500);
                        break;
                    }
                    else if (File.Exists(sFile))
                    {
                        bRetorno = true;
                    }
                    System.Threading.Thread.Sleep(10);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("EsperarSTS: " + ex.Message);
            }
            finally
            {
                _oAlert.Stop();
                // The status file is deleted whether or not it arrived, so the next request starts
                // without it.
                ApagarArquivo(sFile);
            }

            return bRetorno;
        }

        /// <summary>
        /// Waits up to 10 timeout units for the reply, then reads and logs its non-empty lines and
        /// parses them into a clsTxtArquivo. A reply is accepted only when its 001-000 equals the
        /// expected id, or in PENDENTE mode when it has any 001-000. A reply with another id or
        /// without one is read again on each pass until an abort or a timeout. On approval it fills
        /// the result, builds the receipt, and either keeps the file as pending or deletes it.
        /// </summary>
        private bool LerRetorno(string sFile, string s001_000, ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            try
            {
                _oAlert.iTimeOut = 10;
                _oAlert.sMsgPadrao = "Verificando Resposta (ConvCard)";
                _oAlert.sTpMsg = "0";
                _oAlert.Start();
                clsResult._CdTEFRet = "";
                clsResult._MsgTEFRet = "";
                while (true)
                {
                    Application.DoEvents();
                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        _Resultado = "800010";
                        _Mensagem = cstMsgAbandonadoEspecial;
                        _oAlert.Display(_Mensagem);
                        System.Threading.Thread.Sleep(500);
                        break;
                    }
                    else if (_oAlert.bTimeOut)
                    {
                        _Resultado = "800010";
                        _Mensagem = cstTimeOutLerArquivo;
                        _oAlert.Display(_Mensagem);
                        System.Threading.Thread.Sleep(500);
                        break;
                    }
                    else if (File.Exists(sFile))
                    {
                        try
                        {
                            double dVlr;
                            string[] sLines = null;
                            sLines = File.ReadAllLines(sFile);
                            var oSTRTxt = new clsTxtArquivo();
                            List<string> _ltemp;
                            string _tempretorno = "TF << " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine;
                            foreach (var sLinha in sLines)
                            {
                                if (!string.IsNullOrEmpty(sLinha))
                                {
                                    _tempretorno = _tempretorno + sLinha + Environment.NewLine;
                                    this.PreencherEstrutura(ref oSTRTxt, sLinha);
                                }
                            }
                            clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, _tempretorno + Environment.NewLine);
                            if (!string.IsNullOrEmpty(oSTRTxt.s001_000))
                            {
                                // "PENDENTE" is a mode marker passed by ExecutarPendente in place
                                // of a real id.
                                if (oSTRTxt.s001_000 == s001_000 || s001_000 == "PENDENTE")
                                {
                                    _ltemp = new List<string>();
                                    dVlr = 0.0;
                                    clsResult._Funcao = oSTRTxt.s000_000;
                                    // For each of 002, 003, 010, 012, 022 and 023, the reply's
                                    // value wins. When only the request field has a value, that
                                    // value is used and recorded in _ltemp, so it can be appended
                                    // to the kept file and a later rescan sees complete data.
                                    if (!string.IsNullOrEmpty(oSTRTxt.s002_000))
                                    {
                                        clsResult._TEFDocumentoFiscal = oSTRTxt.s002_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s002_000))
                                    {
                                        clsResult._TEFDocumentoFiscal = this.s002_000;
                                        _ltemp.Add("002-000" + cstSeparaCampos + this.s002_000);
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s003_000))
                                    {
                                        // Read as cents after separators are stripped, so "12,50"
                                        // or "1250" both give 12.5 below. If parsing fails, dVlr
                                        // is 0.
                                        oSTRTxt.s003_000 = oSTRTxt.s003_000.Replace(",", "").Replace(".", "");
                                        double.TryParse(oSTRTxt.s003_000, out dVlr);
                                    }
                                    else if (!string.IsNullOrEmpty(this.s003_000))
                                    {
                                        double.TryParse(this.s003_000, out dVlr);
                                        _ltemp.Add("003-000" + cstSeparaCampos + this.s003_000);
                                    }
                                    clsResult._dVlrTrn = dVlr /100;
                                    if (!string.IsNullOrEmpty(oSTRTxt.s009_000))
                                    {
                                        clsResult._CdTEFRet = oSTRTxt.s009_000;
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s010_000))
                                    {
                                        clsResult._TEFRedeAdquirente = oSTRTxt.s010_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s010_000))
                                    {
                                        clsResult._TEFRedeAdquirente = this.s010_000;
                                        _ltemp.Add("010-000" + cstSeparaCampos + this.s010_000);
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s012_000))
                                    {
                                        clsResult._NSU = oSTRTxt.s012_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s012_000))
                                    {
                                        clsResult._NSU = this.s012_000;
                                        _ltemp.Add("012-000" + cstSeparaCampos + this.s012_000);
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s022_000))
                                    {
                                        clsResult._TEFDataComprovante = oSTRTxt.s022_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s022_000))
                                    {
                                        clsResult._TEFDataComprovante = this.s022_000;
                                        _ltemp.Add("022-000" + cstSeparaCampos + this.s022_000);
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s023_000))
                                    {
                                        clsResult._TEFHoraComprovante = oSTRTxt.s023_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s023_000))
                                    {
                                        clsResult._TEFHoraComprovante = this.s023_000;
                                        _ltemp.Add("023-000" + cstSeparaCampos + this.s023_000);
                                    }
                                    // Builds the client's message from 030-000 and then 031-000,
                                    // joined by a newline only when text already exists.
                                    clsResult._MsgTEFRet = (clsResult._MsgTEFRet ?? "").Trim();
                                    if (!string.IsNullOrEmpty(oSTRTxt.s030_000))
                                    {
                                        var clsResult2 = clsResult;
                                        clsResult2._MsgTEFRet += ((clsResult._MsgTEFRet != string.Empty) ? Environment.NewLine : "") + oSTRTxt.s030_000;
                                    }
                                    if (!string.IsNullOrEmpty(oSTRTxt.s031_000))
                                    {
                                        var clsResult3 = clsResult;
                                        clsResult3._MsgTEFRet += ((clsResult._MsgTEFRet != string.Empty) ? Environment.NewLine : "") + oSTRTxt.s031_000;
                                    }
                                    // Approval is decided only by the 009-000 code. Any other
                                    // value, or none, goes to the refusal branch.
                                    if (clsResult._CdTEFRet.Trim() == cstCdTefOk)
                                    {
                                        bRetorno = true;
                                        _Mensagem = "";
                                        _Resultado = "000000";
                                        if (!string.IsNullOrEmpty(oSTRTxt.s011_000))
                                        {
                                            clsResult._TEFTipoTransacao = oSTRTxt.s011_000;
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s013_000))
                                        {
                                            clsResult._TEFCodigoAutorizacao = oSTRTxt.s013_000;
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s018_000))
                                        {
                                            dVlr = 0.0;
                                            double.TryParse(oSTRTxt.s018_000, out dVlr);
                                        }
                                        else
                                        {
                                            // A missing 018-000 means one installment. An
                                            // unparsable one gives 0, and the cast truncates any
                                            // fraction.
                                            dVlr = 1.0;
                                        }
                                        clsResult._TEFQtdeParcelas = (int)dVlr;
                                        if (!string.IsNullOrEmpty(oSTRTxt.s010_000))
                                        {
                                            // The card name takes 010-000 when present, or
                                            // otherwise the acquirer set above, which may itself
                                            // come from the request field.
                                            clsResult._TEFNomeCartaoOuAdministradora = oSTRTxt.s010_000;
                                        }
                                        else
                                        {
                                            clsResult._TEFNomeCartaoOuAdministradora = clsResult._TEFRedeAdquirente;
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s003_001))
                                        {
                                            clsResult._TEFNumeroCartao = oSTRTxt.s003_001;
                                        }
                                        clsResult._TEFCNPJCartaoOuAdministradora = this.CNPJCartao_Admin(clsResult._TEFNomeCartaoOuAdministradora);
                                        clsResult._SistemaDescAdm = this.Descricao_Admin(clsResult);
                                        clsResult._SistemaDebCredAdm = this.DebCred_Admin(clsResult._TEFTipoTransacao);
                                        MontarComprovante(oSTRTxt, ref clsResult);
                                        // Confirmation is required exactly when MontarComprovante
                                        // produced receipt lines. A reply without 029 lines counts
                                        // as complete as it stands.
                                        clsResult._RequerConfirmacao = clsResult._lsImprimir != null && clsResult._lsImprimir.Count() > 0;
                                    }
                                    else
                                    {
                                        bRetorno = false;
                                        _Mensagem = "Retorno TEF";
                                        _Resultado = "000001";
                                        // A refusal never requires confirmation, so it always
                                        // takes the cleanup branch below.
                                        clsResult._RequerConfirmacao = false;
                                    }
                                    if (!clsResult._RequerConfirmacao)
                                    {
                                        if (!bRetorno)
                                        {
                                            // Refused replies go to
                                            // clsPublicas.DeletarArquivosFimTransacao. Approved
                                            // replies without receipt lines skip it.
                                            clsPublicas.DeletarArquivosFimTransacao(sFile);
                                        }
                                        // For a recovered file, 800011 tells ExecutarPendente that
                                        // this file needed nothing and the scan should go on.
                                        // ExecutarPendente then deletes the file.
                                        if (s001_000 == "PENDENTE")
                                        {
                                            bRetorno = false;
                                            _Mensagem = "";
                                            _Resultado = "800011"; 
                                        }
                                        else
                                        {
                                            // A live reply that needs nothing more is deleted at
                                            // once.
                                            ApagarArquivo(sFile);
                                        }
                                    }
                                    else
                                    {
                                        //Atualizar Informações
                                        if (_ltemp != null && _ltemp.Count > 0)
                                        {
                                            // Appends the fallback values gathered above, so the
                                            // kept file carries them on the next read.
                                            File.AppendAllLines(sFile, _ltemp);
                                        }
                                        if (s001_000 != "PENDENTE")
                                        {
                                            // Live replies are handed to RenomearParaPendente by
                                            // ref, and _FileTrn stores whatever path sFile holds
                                            // afterward.
                                            clsPublicas.RenomearParaPendente(ref sFile, clsResult._lsImprimir);
                                        }
                                        clsResult._FileTrn = sFile;
                                        if (s001_000 != "PENDENTE" && this._bCNFAutomatico && oSTRTxt.s000_000 == TEF_Funcoes.CRT.ToString())
                                        {
                                            // The sale's code and message are saved and restored,
                                            // because CNF_Automatico runs Executar, which would
                                            // otherwise leave the confirmation's status as this
                                            // sale's result.
                                            string sResultadoVenda = _Resultado;
                                            string sMensagemVenda = _Mensagem;
                                            CNF_Automatico(ref clsResult);
                                            _Resultado = sResultadoVenda;
                                            _Mensagem = sMensagemVenda;
                                        }
                                    }
                                    // Leaves the wait loop once a matching reply has been handled.
                                    break;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            bRetorno = false;
                            // Wrapped here and again by the outer catch, so the caller sees
                            // "LerRetorno: LerRetorno-2: " followed by the original message.
                            throw new Exception("LerRetorno-2: " + ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("LerRetorno: " + ex.Message);
            }
            finally
            {
                _oAlert.Stop();
                // Logs the outcome in finally, so even a throwing read leaves a FALSE entry.
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "LerRetorno: " + (bRetorno ? "TRUE" : "FALSE") + Environment.NewLine);
            }

            return bRetorno;
        }

        /// <summary>
        /// Copies the 029 receipt lines twice into _lsImprimir, with four blank lines and a
        /// "&lt;gui&gt;&lt;/gui&gt;" marker between the copies. Three receipt lines give 3 + 4 + 1
        /// + 3 = 11 entries. Nothing is added when the reply has no 029 lines.
        /// </summary>
        private void MontarComprovante(clsTxtArquivo oSTRTxt, ref clsRetornoComprovante clsResult)
        {
            if (oSTRTxt != null)
            {
                int iSaltarLines = 4;
                //s029 Vias
                if (oSTRTxt.s029_000 != null && oSTRTxt.s029_000.Count > 0)
                {
                    for (int x = 1; x <= 2; x++)
                    {
                        foreach (var item in oSTRTxt.s029_000)
                        {
                            AddInList(clsResult._lsImprimir, item, 0);
                        }
                        if (x == 1)
                        {
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLines);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Fills a fresh request record for the given function, stamps a 10-digit id of month, day,
        /// hour, minute and second as 001-000, and adds 999-999. It then writes every non-null
        /// field as a line, sorted by property name so keys come out in ascending order. It returns
        /// true when any line was produced. A function without a case leaves 000-000 empty, builds
        /// no text, and returns false with a message.
        /// </summary>
        private bool MontarString(TEF_Funcoes enumFNC, ref clsTxtArquivo oSTRReq)
        {
            string sCampo;
            bool bRetorno = false;

            try
            {
                _oAlert.Display("Aguarde (Montar String)");
                oSTRReq = new clsTxtArquivo();
                sCampo = string.Empty;
                switch (enumFNC)
                {
                    case TEF_Funcoes.ADM:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        break;

                    case TEF_Funcoes.CNC:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        oSTRReq.s002_000 = this.s002_000;
                        // s003_000 must be set before CNC, CRT or ICI. A null value throws here,
                        // and the exception comes back wrapped as "MontarString: ".
                        oSTRReq.s003_000 = this.s003_000.Replace(",", "").Replace(".", "");
                        oSTRReq.s010_000 = this.s010_000;
                        oSTRReq.s012_000 = this.s012_000;
                        oSTRReq.s022_000 = this.s022_000;
                        oSTRReq.s023_000 = this.s023_000;
                        break;

                    case TEF_Funcoes.CRT:
                    case TEF_Funcoes.ICI:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        oSTRReq.s002_000 = this.s002_000;
                        oSTRReq.s003_000 = this.s003_000.Replace(",", "").Replace(".", "");
                        oSTRReq.s040_XXX = this.s040_XXX;
                        break;

                    case TEF_Funcoes.CNF:
                    case TEF_Funcoes.NCN:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        // The fiscal document is sent with a confirmation only when one is known;
                        // 010 and 012 are always copied, and a null value is skipped when writing.
                        if (!string.IsNullOrEmpty(this.s002_000))
                        {
                            oSTRReq.s002_000 = this.s002_000;
                        }
                        oSTRReq.s010_000 = this.s010_000;
                        oSTRReq.s012_000 = this.s012_000;
                        break;

                    default:
                        _Resultado = "800010";
                        _Mensagem = "Funcao TEF Nao Programado: " + enumFNC.ToString();
                        break;
                }

                if (!string.IsNullOrEmpty(oSTRReq.s000_000))
                {
                    Type tStruct = oSTRReq.GetType();
                    oSTRReq.s001_000 = DateTime.Now.ToString("MMddHHmmss");
                    oSTRReq.s999_999 = "FIM";
                    sLine = string.Empty;
                    PropertyInfo[] rgPropsNames = tStruct.GetProperties();
                    // Sorting by name fixes the line order, since reflection does not guarantee
                    // property order. It also puts s999_999 last.
                    Array.Sort(rgPropsNames, (propertyInfo1, propertyInfo2) => propertyInfo1.Name.CompareTo(propertyInfo2.Name));
                    foreach (var property in rgPropsNames)
                    {
                        sCampo = property.Name;
                        // Only names of 8 characters that contain "_" are field keys, which covers
                        // every property of clsTxtArquivo.
                        if ((sCampo.Length == 8) && (sCampo.IndexOf('_') != -1))
                        {
                            if (property.GetValue(oSTRReq, null) != null)
                            {
                                string sCampoAux = "";
                                // A name containing "XXX" marks the product list. The key comes
                                // from the name without its "s", and each product becomes a line
                                // numbered from 001. A non-list value under such a name sets
                                // sCampoAux to the whole name, so the plain write below skips it.
                                if (sCampo.IndexOf("XXX") > -1)
                                {
                                    if (property.GetValue(oSTRReq).GetType() == typeof(List<clsVenderCartao.Produtos>))
                                    {
                                        sCampoAux = Publicas.objSTR.RetString(sCampo.Substring(1), "_", 1);
                                        int iPos = 0;
                                        foreach (clsVenderCartao.Produtos item in property.GetValue(oSTRReq) as List<clsVenderCartao.Produtos>)
                                        {
                                            iPos = iPos + 1;
                                            // Fixed-width layout: the product code is zero-padded
                                            // to 13, the quantity is truncated to an integer and
                                            // zero-padded to 6, the net value has its separators
                                            // removed and is zero-padded to 12, and the
                                            // description is space-padded to 30. Code "789" with
                                            // quantity 2 starts "0000000000789000002".
                                            sLine = sLine + sCampoAux + "-" + iPos.ToString().PadLeft(3, '0') + cstSeparaCampos
                                                + item.CodProduto.PadLeft(13, '0')
                                                + ((int)item.Quantidade).ToString().PadLeft(6, '0')
                                                + item.ValorLiquido.ToString().Replace(",", "").Replace(".", "").PadLeft(12, '0')
                                                + item.DscProduto.PadRight(30) + Environment.NewLine;
                                        }
                                    }
                                    else
                                    {
                                        sCampoAux = sCampo;
                                    }
                                }
                                if (sCampoAux == string.Empty)
                                {
                                    // Turns the property name into the key, so "s012_000" becomes
                                    // "s012-000" and then "012-000".
                                    sCampo = property.Name.Replace("_", "-").Substring(1, 7);
                                    sLine = sLine + sCampo + cstSeparaCampos + property.GetValue(oSTRReq, null) + Environment.NewLine;
                                }
                            }
                        }
                    }
                    bRetorno = !string.IsNullOrEmpty(sLine);
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("MontarString: " + ex.Message);
            }

            return bRetorno;
        }

        /// <summary>
        /// Parses one reply line into the record. It splits at " = ", turns the key into a property
        /// name ("029-001" becomes "s029_001"), and trims trailing spaces from the value. Keys
        /// starting with 029, 711, 713 or 715 have one surrounding quote stripped from each end and
        /// are added to the list property ending in "_000". Other keys set the string property of
        /// the same name, so a repeated key keeps its last value. Unknown keys are ignored, and any
        /// exception drops only this line.
        /// </summary>
        private void PreencherEstrutura(ref clsTxtArquivo oSTRTxt, string sLinha)
        {
            try
            {
                PropertyInfo oProp;
                Type oTipo = oSTRTxt.GetType();
                string sConteudo = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 2);
                sLinha = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 1);
                sLinha = "s" + sLinha.Trim().Replace("-", "_");
                sConteudo = sConteudo.TrimEnd();

                // A key shorter than four characters makes this Substring throw, and the catch
                // below drops the line.
                string s0XX_XXX = sLinha.Substring(0, 5);
                if (s0XX_XXX == "s029_" || s0XX_XXX == "s711_" || s0XX_XXX == "s713_" || s0XX_XXX == "s715_")
                {
                    if (!string.IsNullOrEmpty(sConteudo.Trim()))
                    {
                        // A line such as 029-001 = "  TOTAL" adds "  TOTAL": leading spaces inside
                        // the quotes are kept, and only the quotes are removed.
                        if (sConteudo.Substring(0, 1) == "\"")
                        {
                            sConteudo = sConteudo.Substring(1);
                        }
                        if (sConteudo.Substring(sConteudo.Length - 1, 1) == "\"")
                        {
                            sConteudo = sConteudo.Substring(0, sConteudo.Length - 1);
                        }
                    }
                    sLinha = sLinha.Substring(0, 5) + "000";
                    oProp = oTipo.GetProperty(sLinha);
                    if (oProp != null)
                    {
                        IList lstAux = (IList)oProp.GetValue(oSTRTxt, null);
                        // The list is created on the first receipt line and stored back, so later
                        // lines append to the same list.
                        if (lstAux == null)
                        {
                            lstAux = new List<string>();
                        }
                        lstAux.Add(sConteudo);
                        oProp.SetValue(oSTRTxt, lstAux, null);
                    }
                }
                else
                {
                    oProp = oTipo.GetProperty(sLinha);
                    if (oProp != null)
                    {
                        oProp.SetValue(oSTRTxt, sConteudo, null);
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Returns true; nothing in the body can throw.
        /// </summary>
        private bool VerPendente()
        {
            bool bRetorno = false;
            try
            {
                bRetorno = true;
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("VerPendente: " + ex.Message);
            }

            return bRetorno;
        }
    }
}
