/*
 * Runs card-payment operations by exchanging "key = value" text files with an external client
 * program. Requests go to one directory and replies are polled for in another, both under the same
 * file name. Executar builds the request text from the public fields through reflection over
 * clsTxtArquivo, writes it, waits for a matching .sts acknowledgement, and for most functions then
 * waits for the reply and turns it into a clsRetornoComprovante. Replies that need confirmation
 * stay on disk as pending files, which ExecutarPendente rescans and CNF_Automatico can confirm at
 * once. The fields _Resultado and _Mensagem carry status between these steps, and every wait polls
 * the disk on the UI thread while the shared _oAlert form reports timeout or abandonment.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using Auxiliares;
using System.Threading;

namespace clsTEF.Class
{
    public class clsSitefTxt
    {
        #region CONSTANTES

        /// <summary>
        /// Compared with the trimmed 009-000 reply field in LerRetorno; any other value, including
        /// the empty string left when the reply has no 009-000 line, takes the failure branch.
        /// </summary>
        private const string cstCdTefOk = "0";
        /// <summary>
        /// Separator used both ways: MontarString and AtualizarCNF write lines as key, this text
        /// and value, and PreencherEstrutura and LerRetorno split or rebuild reply lines around the
        /// same text, so the request, the reply and the pending-file additions share one line
        /// format.
        /// </summary>
        private const string cstSeparaCampos = " = ";
        private const string cstMsgAbandonado = "(AC) Abandonado Pelo Operador [ESC]";
        private const string cstMsgAbandonadoEspecial = "(AC) Abandonado Pelo Operador [ESP]";
        /// <summary>
        /// Shown both when the .sts acknowledgement does not arrive in EsperarSTS and when the
        /// reply file does not arrive in EsperarArquivo.
        /// </summary>
        private const string cstMsgTimeOut = "ClienteSitef Fora do Ar !";
        /// <summary>
        /// Used only by LerRetorno when its own short timeout ends before a reply with the expected
        /// identifier has been read.
        /// </summary>
        private const string cstTimeOutLerArquivo = "Nao Foi Possivel Ler Arquivo de Resposta !";

        #endregion

        #region PROPRIEDADES
        /// <summary>
        /// Progress form shared by every step; each wait sets iTimeOut, sMsgPadrao and sTpMsg
        /// itself before Start and calls Stop in a finally block, and the loops end when its
        /// bTimeOut or bCTRL_ALT_F9 flag turns true.
        /// </summary>
        public wfrmAguarde.frmAguarde _oAlert; 
        public System.Windows.Forms.IWin32Window _Me;
        /// <summary>
        /// Searched case-insensitively for "qualid" and "d-tef" in MontarString, so it must be
        /// non-null before CRT, ICI, CNF or NCN are built, because IndexOf is called on it
        /// directly.
        /// </summary>
        public string _DsRede;

        /// <summary>
        /// File name used in both _sPathReq and _sPathResp; its name without extension also names
        /// the .sts acknowledgement, and ExecutarPendente looks for it both plain and with a
        /// "pend_NN_" prefix.
        /// </summary>
        public string _sFileTrn;
        public string _sPathReq;//Local onde sera criado o arquivo de solicitacao
        public string _sPathResp;//Local onde o arquivo de resposta sera gravado
        /// <summary>
        /// Timeout handed to the alert only while waiting for the reply file; the acknowledgement
        /// wait uses 30 and the reply read uses 10 instead.
        /// </summary>
        public int _iTimeOut;
        /// <summary>
        /// When true, an approved CRT reply that needs confirmation is confirmed at once inside
        /// LerRetorno through CNF_Automatico; pending files read by ExecutarPendente are never
        /// confirmed this way.
        /// </summary>
        public bool _bCNFAutomatico;
        /// <summary>
        /// These request fields are copied into the outgoing request by MontarString according to
        /// the function, and LerRetorno falls back on them when the reply lacks the matching field;
        /// CNF_Automatico overwrites s002_000, s010_000, s012_000 and s027_000 before it confirms.
        /// </summary>
        public string s002_000 { get; set; }
        public string s004_000 { get; set; }
        public string s010_000 { get; set; }
        public string s010_003 { get; set; }
        public string s012_000 { get; set; }
        public string s022_000 { get; set; }
        public string s023_000 { get; set; }
        public string s027_000 { get; set; }
        public string s210_084 { get; set; }
        /// <summary>
        /// The stored text is whatever FormatDec returns for the value with 2 and true;
        /// MontarString and LerRetorno strip "," and "." from it before sending or parsing, so a
        /// formatted "12,50" travels as "1250" and is read back as 1250 / 100 = 12.5.
        /// </summary>
        public string s003_000
        {
            get { return _s003_000; }
            set
            {
                _s003_000 = Publicas.objAUX.FormatDec(value, 2, true);
            }
        }
        /// <summary>
        /// Names are written as text into the 000-000 field through ToString and compared with the
        /// reply's 000-000; MontarString builds only ADM, CNC, CRT, ICI, CNF and NCN, and any other
        /// value makes Executar fail before a file is written.
        /// </summary>
        public enum TEF_Funcoes
        {
            Nenhum,
            ADM,
            ATV,
            CHQ,
            CNF,
            CRT,
            ICI, //CrtInter
            PENDENTE,
            PRE,
            CNC,
            NCN,
            CDP
        }

        /// <summary>
        /// Raised from 0 to 1 the first time EsperarArquivo finishes without an exception; nothing
        /// in this class changes it afterwards.
        /// </summary>
        private int _dNrTrn;
        public int dNrTrn { get { return _dNrTrn; } }
        private string _s003_000;
        /// <summary>
        /// Request text built by MontarString and written by CriarArquivo; it stays set after the
        /// call and is repeated in the acknowledgement log lines of EsperarSTS.
        /// </summary>
        private string sLine;
        /// <summary>
        /// Status text shared by all steps; each step overwrites it with its own outcome and the
        /// public methods copy it into the result in their finally blocks.
        /// </summary>
        private string _Mensagem;
        /// <summary>
        /// Status code shared like _Mensagem; LerRetorno sets "000000" on an approved reply and
        /// ExecutarPendente compares the copied code against "000000" and "800011" to choose what
        /// to do with each file.
        /// </summary>
        private string _Resultado;

        #endregion

        #region METODOS

        /// <summary>
        /// Runs one function end to end and returns true only when every step succeeded. For CNF
        /// and NCN the function stops after the acknowledgement; for the others it waits for the
        /// reply and reads it. The status is copied into clsResult even when a step throws.
        /// </summary>
        public bool Executar(TEF_Funcoes enumFNC, ref clsRetornoComprovante clsResult)
        {
            bool _bRet = false;
            // The caller's object is replaced, not filled, so a result passed in from an earlier
            // call keeps its old values.
            clsResult = new clsRetornoComprovante();
            // Starts with the code that the timeout and abandonment paths also use, so an early
            // failure that sets no code of its own still reports it.
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";
            try
            {
                _oAlert.Display("Aguarde");

                // Filled by MontarString; its 001-000 identifier is what LerRetorno requires the
                // reply to carry.
                clsTxtArquivo oSTRReq = null;

                string sFileReq = Path.Combine(_sPathReq, _sFileTrn);
                string sFileResp = Path.Combine(_sPathResp, _sFileTrn);

                // The && chain stops at the first failed step, so an unsupported function never
                // creates a request file and never waits.
                _bRet = MontarString(enumFNC, ref oSTRReq);
                _bRet = _bRet && CriarArquivo(sFileReq);

                // Confirmation and non-confirmation get no reply to read, so a written and
                // acknowledged request counts as success here and the success code is set
                // directly.
                switch (enumFNC)
                {
                    case TEF_Funcoes.CNF:
                    case TEF_Funcoes.NCN:
                        if (_bRet)
                        {
                            _Resultado = "000000";
                            _Mensagem = "";
                        }
                        break;
                    default:
                        // Other functions wait up to _iTimeOut for the reply and then accept only
                        // a reply whose 001-000 equals the identifier of this request.
                        _bRet = _bRet && EsperarArquivo(sFileResp);
                        _bRet = _bRet && LerRetorno(sFileResp, oSTRReq.s001_000, ref clsResult);
                        break;
                }
            }
            catch (Exception Ex)
            {
                // Messages from the helpers arrive already prefixed, for example "LerRetorno:
                // LerRetorno-2: ...", and this adds "Executar: " in front, so the text shows the
                // whole call chain.
                _bRet = false;
                _Resultado = "990001";
                _Mensagem = "Executar: " + Ex.Message;
            }
            finally
            {
                // Runs on every path, so clsResult always ends with the last code and message held
                // in the shared fields.
                clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
            }

            return _bRet;
        }

        /// <summary>
        /// Scans the response directory for leftover replies, reads each one without an identifier
        /// check and gathers those still needing confirmation into lstPendentes. The list is
        /// created on first use and the result of the last processed file is returned with the
        /// final status.
        /// </summary>
        public clsRetornoComprovante ExecutarPendente(ref List<clsRetornoComprovante> lstPendentes)
        {
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            this._Resultado = "000001";
            this._Mensagem = "";
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";
            List<string> lstComprovante = null;

            try
            {
                _oAlert.Display("Aguarde");

                string sFileComRenomear;
                // Twenty-one candidates: on the first pass i is 20 and the plain _sFileTrn is
                // checked, then 19 down to 0 with a two-digit prefix, so for i = 5 the name is
                // "pend_05_" followed by _sFileTrn.
                for (int i = 20; i >= 0; i += -1)
                {
                    if (i == 20)
                    {
                        sFileComRenomear = _sFileTrn;
                    }
                    else
                    {
                        sFileComRenomear = "pend_" + i.ToString().PadLeft(2, '0') + "_" + _sFileTrn;
                    }

                    sFileComRenomear = Path.Combine(_sPathResp, sFileComRenomear);

                    if (File.Exists(sFileComRenomear))
                    {
                        // A fresh result and status per file keeps fields of the previous file out
                        // of this one; each result added to lstPendentes is a separate object.
                        clsResult = new clsRetornoComprovante();
                        this._Resultado = "000001";
                        this._Mensagem = "";
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";

                        // Passing "PENDENTE" makes LerRetorno accept any 001-000 and keeps it from
                        // renaming, deleting or auto-confirming the file, leaving those choices to
                        // this loop.
                        LerRetorno(sFileComRenomear, "PENDENTE", ref clsResult);

                        clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
                        if( clsResult._Resultado == "000000" )
                        {
                            // A confirmed file reads back as CNF because CNF_Automatico appends
                            // "000-000 = CNF" to it, and PreencherEstrutura lets the later line
                            // overwrite the earlier function code.
                            clsResult._TrnFinalizado = ( clsResult._RequerConfirmacao && clsResult._Funcao == TEF_Funcoes.CNF.ToString() );
                            if (clsResult._RequerConfirmacao == true)
                            {
                                if (lstPendentes == null)
                                {
                                    lstPendentes = new List<clsRetornoComprovante>();
                                }

                                // Stamps the pending entry with the current global identity from
                                // clsPublicas so each list item carries it.
                                clsResult._CdTef = clsPublicas._CdTef;
                                clsResult._DsTef = clsPublicas._DsTef;
                                clsResult._DsRede = clsPublicas._DsRede;
                                lstPendentes.Add(clsResult);
                            }
                            else
                            {
                                // Success without a confirmation requirement needs no further
                                // action, so the file named in the result is removed.
                                ApagarArquivo(clsResult._FileTrn);
                            }
                        }
                        else if(clsResult._Resultado == "800011") 
                        {
                            this._Resultado = "000001";
                            ApagarArquivo(sFileComRenomear);
                        }
                        else
                        {
                            //erro mais grave
                            break;
                        }

                        // Clears the reply code and text on this object, which is the same
                        // instance already added to lstPendentes when it needed confirmation.
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";
                    }
                }
            }
            catch (Exception Ex)
            {
                this._Resultado = "990001";
                this._Mensagem = "Executar: " + Ex.Message;
            }
            finally
            {
                if (lstComprovante != null)
                {
                    clsResult._lsMsg = lstComprovante;
                }

                // The status of the last processed file, or of the exception, is copied into the
                // returned result.
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return clsResult;
        }

        /// <summary>
        /// Adds iSaltarLinhas empty lines and then sConteudo, which is skipped in that case when
        /// empty; with 0 it adds sConteudo as is, even empty. For example
        /// ("&lt;gui&gt;&lt;/gui&gt;", 4) adds four empty lines and then the marker.
        /// </summary>
        private void AddInList(List<string> lstStr, string sConteudo, int iSaltarLinhas)
        {
            if (lstStr == null)
                lstStr = new List<string>();

            if (iSaltarLinhas > 0)
            {
                for (var iCont = 1; (iCont <= iSaltarLinhas); iCont++)
                    lstStr.Add("");

                if (!string.IsNullOrEmpty(sConteudo))
                    lstStr.Add(sConteudo);
            }
            else
                lstStr.Add(sConteudo);
        }

        /// <summary>
        /// Deleting a missing file is not an error for File.Delete, and any other failure is
        /// swallowed, so callers use this on files that may or may not exist without extra checks.
        /// </summary>
        private void ApagarArquivo(string sFile)
        {
            try
            {
                if (!string.IsNullOrEmpty(sFile))
                    File.Delete(sFile);
            }
            catch (Exception)
            {
                //Apenas ignora o erro
            }
        }

        /// <summary>
        /// Appends one line built from the field and value, for example "000-000 = CNF"; nothing is
        /// rewritten, but because the parser lets the last occurrence of a key win, appending works
        /// as an update when the file is read again.
        /// </summary>
        private void AtualizarCNF(string sFile, string sCampo, string sConteudo)
        {
            string sLine = string.Empty;

            sLine = (sCampo + cstSeparaCampos + sConteudo) + Environment.NewLine;

            File.AppendAllText(sFile, sLine);
        }

        /// <summary>
        /// Confirms a transaction right after its reply is read. When the reply needs confirmation,
        /// the identifying fields are loaded into the request fields and a CNF request is sent
        /// through Executar. On success the transaction is marked finished and the file is tagged
        /// as confirmed; the return value is true when the resulting code is "000000".
        /// </summary>
        private bool CNF_Automatico(ref clsRetornoComprovante clsTrn)
        {
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            bool _bRet = false;
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");

                if (clsTrn._RequerConfirmacao)
                {
                    // These four fields overwrite the instance request fields that MontarString
                    // copies into a CNF request, so they also stay changed for later calls on this
                    // instance.
                    s002_000 = clsTrn._TEFDocumentoFiscal;
                    s010_000 = clsTrn._TEFRedeAdquirente;
                    s012_000 = clsTrn._NSU;
                    s027_000 = clsTrn._TEFCodigoControle;
                    Executar(TEF_Funcoes.CNF, ref clsResult);
                }
                else
                    clsResult._Resultado = "000000";

                if (clsResult._Resultado == "000000")
                {
                    clsTrn._TrnFinalizado = true;
                    // Tagging the pending file lets a later ExecutarPendente see the function as
                    // CNF and report the transaction as finished.
                    AtualizarCNF(clsTrn._FileTrn, "000-000", Class.clsSitefTxt.TEF_Funcoes.CNF.ToString());
                }
            }
            catch (Exception EX)
            {
                this._Resultado = "990001";
                this._Mensagem = "CNF_Automatico: " + EX.Message;
            }
            finally
            {
                // Read from the result filled by the inner Executar call, whose own finally
                // already copied its status there.
                _bRet = clsResult._Resultado == "000000";
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return _bRet;
        }

        /// <summary>
        /// Maps a card or administrator name to a fixed digit string by upper-case substring tests
        /// and returns empty when nothing matches or the name is empty. The first four tests are
        /// separate ifs and the rest is one if/else-if chain, so when several substrings are found
        /// the last matching test decides.
        /// </summary>
        private string CNPJCartao_Admin(string sNomeCrtAdm)
        {
            string ret = "";

            if (!(string.IsNullOrEmpty(sNomeCrtAdm)))
            {
                sNomeCrtAdm = sNomeCrtAdm.ToUpper();
                if (sNomeCrtAdm.IndexOf("AMERIC") != -1 || sNomeCrtAdm.IndexOf("AMEX") != -1)
                    ret = "60419645000195";
                if (sNomeCrtAdm.IndexOf("MAESTRO") != -1 || sNomeCrtAdm.IndexOf("MASTER") != -1)
                    ret = "00891937000102";
                if (sNomeCrtAdm.IndexOf("SENF") != -1 || sNomeCrtAdm.IndexOf("PARAT") != -1)
                    ret = "03877288000175";
                if (sNomeCrtAdm.IndexOf("UNICAR") != -1 || sNomeCrtAdm.IndexOf("TRICARD") != -1)
                    ret = "61071387000161";
                if (sNomeCrtAdm.IndexOf("VISA") != -1 || sNomeCrtAdm.IndexOf("ELO ") != -1 || sNomeCrtAdm.IndexOf("ELO_") != -1)
                    ret = "01027058000191";
                else if (sNomeCrtAdm.IndexOf("CABAL") != -1)
                    ret = "03766873000106";
                else if (sNomeCrtAdm.IndexOf("GOODC") != -1)
                    ret = "08273364000238";
                else if (sNomeCrtAdm.IndexOf("HIPER") != -1)
                    ret = "03012230000169";
                else if (sNomeCrtAdm.IndexOf("PERN") != -1)
                    ret = "43180355000112";
                else if (sNomeCrtAdm.IndexOf("PERSON") != -1)
                    ret = "04376768000115";
                else if (sNomeCrtAdm.IndexOf("QUALI") != -1)  // 004 QUALICARD
                    ret = "02576670000186";
                else if (sNomeCrtAdm.IndexOf("RENN") != -1)
                    ret = "90055609000150";
                else if (sNomeCrtAdm.IndexOf("SODEX") != -1)
                    ret = "69034668000156";
                else if (sNomeCrtAdm.IndexOf("SOROC") != -1)
                    ret = "60114865000100";
                else if (sNomeCrtAdm.IndexOf("TELEN") != -1)
                    ret = "41922550000145";
                else if (sNomeCrtAdm.IndexOf("TICKET") != -1)
                    ret = "47866934000174";
            }
            return ret;
        }

        /// <summary>
        /// TAG10-014
        /// </summary>
        /// <param name="sTpTransacao"></param>
        /// <returns></returns>
        private string DebCred_Admin(string sTpTransacao)
        {
            int iAux;
            string ret = "0";

            if (!(string.IsNullOrEmpty(sTpTransacao)))
            {
                int.TryParse(sTpTransacao, out iAux);
                if (new List<int> { 18, 48, 50, 54, 55, 56, 63 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret = "1";
                }
                else if (new List<int> { 32, 33, 34, 35, 36, 38, 42 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret = "2";
                }
            }
            return ret;
        }

        /// <summary>
        /// Builds a label from the card or administrator name, or the acquirer network when the
        /// name is empty, a hyphen and the kind of transaction. For example type "18" gives
        /// "NAME-CRÉDITO", "99" gives "NAME-099", text that does not parse gives "NAME-000" and an
        /// empty type gives "NAME-NAO DEFINIDO".
        /// </summary>
        private string Descricao_Admin(clsRetornoComprovante oDados)
        {
            string ret = (!(string.IsNullOrEmpty(oDados._TEFNomeCartaoOuAdministradora)) ? oDados._TEFNomeCartaoOuAdministradora : oDados._TEFRedeAdquirente);
            int iAux = 0;

            if (string.IsNullOrEmpty(ret))
                ret = string.Empty;

            ret = ret + "-";
            if (!(string.IsNullOrEmpty(oDados._TEFTipoTransacao)))
            {
                int.TryParse(oDados._TEFTipoTransacao, out iAux);
                if (new List<int> { 18, 48, 50, 54, 55, 56, 63 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret += "CRÉDITO";
                }
                else if (new List<int> { 32, 33, 34, 35, 36, 38, 42 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret += "DÉBITO";
                }
                else
                {
                    ret += iAux.ToString().PadLeft(3, '0');
                }
            }
            else
            {
                ret += "NAO DEFINIDO";
            }
            return ret;
        }

        /// <summary>
        /// Returns a fixed name when the trimmed code parses and is in one of the two lists;
        /// otherwise it returns the trimmed default, and an empty string for a null default.
        /// </summary>
        private string Descricao_Bandeira(string sCodigoBandeira, string sDefault)
        {
            int iAux;
            string ret = (sDefault == null ? "" : sDefault.Trim());
            sCodigoBandeira = (sCodigoBandeira == null ? "" : sCodigoBandeira.Trim());

            if (int.TryParse(sCodigoBandeira, out iAux))
            {
                //https://disec.go.gov.br/portalconvenios/ConveniosReCONV/LayoutSitefTXT
                if (new List<int> { 10155, 10303, 10169, 10170, 10171 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret = "SENFF";
                }
                else if (new List<int> { 343 }.FindIndex(delegate (int oItem) { return oItem == iAux; }) > -1)
                {
                    ret = "PRATICARD";
                }
            }

            return ret;
        }
        /// <summary>
        /// Writes the request built by MontarString and waits for its acknowledgement. Returns true
        /// only when the .sts file appears, and removes the request file on every other outcome.
        /// </summary>
        private bool CriarArquivo(string sFile)
        {
            bool _bRet = false;
            try
            {
                _oAlert.Display("Aguarde (Criar Solicitacao)");
                // The acknowledgement lives in the response directory under the request's name
                // without extension, so a request named "req.001" waits for "req.sts".
                string sFileSTS = Path.Combine(_sPathResp, Path.GetFileNameWithoutExtension(sFile) + ".sts");
                string sFileNew = sFile + ".wrk";

                // Clearing leftovers first keeps an acknowledgement or work file from an earlier
                // request from being taken for this one.
                ApagarArquivo(sFile);
                ApagarArquivo(sFileNew);
                ApagarArquivo(sFileSTS);

                // The request name is produced by copying a fully written work file rather than by
                // writing the final file in place.
                File.WriteAllText(sFileNew, sLine);
                File.Copy(sFileNew, sFile, true);
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "AC >> " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine + sLine);

                // Waits with 30 as the alert timeout; EsperarSTS deletes the .sts file after the
                // wait.
                _bRet = EsperarSTS(sFileSTS, 30);
            }
            catch (Exception EX)
            {
                _bRet = false;
                // The exception is rethrown with a fixed prefix, and the finally block still
                // removes the request file because _bRet is false.
                throw new Exception("(AC) Erro Ao Criar Arquivos de Solicitacao" + Environment.NewLine + EX.Message);
            }
            finally
            {
                // A request reported as failed is not left behind for the client to pick up later.
                if (_bRet == false)
                    ApagarArquivo(sFile);
            }

            return _bRet;
        }
        /// <summary>
        /// Polls every 10 ms for the reply file until it exists, the operator abandons or the alert
        /// times out. On abandonment or timeout it sets the failure code and shows the reason for
        /// half a second; any exception is rethrown with a prefix after Stop.
        /// </summary>
        private bool EsperarArquivo(string sFile)
        {
            bool _bRet = false;

            try
            {
                _oAlert.iTimeOut = _iTimeOut;
                _oAlert.sMsgPadrao = "Aguardando Resposta do ClienteSitef";
                _oAlert.sTpMsg = "2";

                _oAlert.Start();

                while (_bRet == false)
                {
                    // Lets the form process messages between polls, so the alert can show progress
                    // while the loop runs on the UI thread.
                    Application.DoEvents();

                    // Abandonment is tested before file existence, so a key press ends the wait
                    // even if the reply has just arrived.
                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        this._Mensagem = cstMsgAbandonadoEspecial;
                        break;
                    }

                    if (_oAlert.bTimeOut)
                    {
                        this._Mensagem = cstMsgTimeOut;
                        break;
                    }

                    if (File.Exists(sFile))
                    {
                        _bRet = true;
                    }

                    Thread.Sleep(10);
                }

                // Only a stop with a reason changes the code and shows the message; a found file
                // leaves the status untouched.
                if ((_bRet == false) && !string.IsNullOrEmpty(this._Mensagem))
                {
                    this._Resultado = "800010";

                    _oAlert.Display(this._Mensagem);
                    Thread.Sleep(500);
                }

                if (_dNrTrn == 0)
                {
                    _dNrTrn++;
                }
            }
            catch (Exception EX)
            {
                _bRet = false;
                throw new Exception("EsperarArquivo: " + EX.Message);
            }
            finally
            {
                _oAlert.Stop();
            }

            return _bRet;
        }

        /// <summary>
        /// Espera a Confirmacao de envio do Arquivo - STS
        /// </summary>
        /// <param name="sFile"></param>
        /// <param name="iTimeOut"></param>
        /// <returns></returns>
        private bool EsperarSTS(string sFile, int iTimeOut)
        {
            bool _bRet = false;
            // The alert settings are set before Start; 30 comes from CriarArquivo and is used here
            // in place of _iTimeOut.
            _oAlert.sMsgPadrao = "Aguardando STS";
            _oAlert.Display(_oAlert.sMsgPadrao);
            _oAlert.iTimeOut = iTimeOut;
            _oAlert.sTpMsg = "2";

            _oAlert.Start();

            try
            {
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "   >> " + DateTime.Now.ToString("HH:mm:ss") + ": Aguardar STS: " + sFile + Environment.NewLine + sLine);
                while (_bRet == false)
                {
                    Application.DoEvents();

                    // A timeout sets the failure code and message itself, so Executar reports it
                    // without CriarArquivo adding anything.
                    if (_oAlert.bTimeOut)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstMsgTimeOut;
                        _oAlert.Display(this._Mensagem);
                        Thread.Sleep(500);
                        break;
                    }

                    if (File.Exists(sFile))
                    {
                        _bRet = true;
                    }

                    Thread.Sleep(10);
                }


                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "   << " + DateTime.Now.ToString("HH:mm:ss") + ": Aguardar STS: " + (_bRet ? "OK" : "ERRO") + Environment.NewLine + sLine);
                
                // When a file with this name exists in the current directory, the wait counts as
                // acknowledged whatever the loop found.
                if (File.Exists("semtefsts.txt")) //SIMULAR O STS
                    _bRet = true;
            }
            catch (Exception EX)
            {
                _bRet = false;
                throw new Exception("EsperarSTS: " + EX.Message);
            }
            finally
            {
                _oAlert.Stop();
                // The acknowledgement is deleted after every wait, found or not, so each .sts file
                // answers exactly one request.
                ApagarArquivo(sFile);
            }

            return _bRet;
        }

        /// <summary>
        /// Reads the reply file and fills clsResult when its 001-000 matches s001_000, or always
        /// when s001_000 is "PENDENTE". Fields missing from the reply are taken from the request
        /// fields and remembered so they can be appended to the file. The approval code, the
        /// confirmation need and the auto-confirm option then decide whether the file is deleted,
        /// renamed to pending or tagged. Returns true only for an approved reply.
        /// </summary>
        private bool LerRetorno(string sFile, string s001_000, ref clsRetornoComprovante clsResult)
        {
            clsTxtArquivo oSTRTxt;
            bool _bRet = false;

            try
            {
                _oAlert.iTimeOut = 10;// Padrão 10 segundos; alterado em 29-07-2015 - Resolver problema de timeout do alert;
                _oAlert.sMsgPadrao = "Verificando Resposta do ClienteSitef";
                _oAlert.sTpMsg = "0";

                _oAlert.Start();

                clsResult._CdTEFRet = "";
                clsResult._MsgTEFRet = "";

                // Loops until abandonment, timeout or a file with a matching identifier; a file
                // with another identifier is read and parsed again on each pass until the timeout
                // ends the loop.
                while (true)
                {
                    Application.DoEvents();

                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstMsgAbandonadoEspecial;
                        _oAlert.Display(this._Mensagem);
                        Thread.Sleep(500);
                        break;
                    }

                    if (_oAlert.bTimeOut)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstTimeOutLerArquivo;
                        _oAlert.Display(this._Mensagem);
                        Thread.Sleep(500);
                        break;
                    }

                    if (File.Exists(sFile))
                    {
                        try
                        {
                            string[] sLinhas = null;
                            sLinhas = File.ReadAllLines(sFile);

                            oSTRTxt = new clsTxtArquivo();
                            List<string> lstValorPendente;
                            string sLogLine = "TF << " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine;
                            // Blank lines are skipped; every other line goes into the log text and
                            // is parsed into oSTRTxt, with a later line overwriting an earlier one
                            // for the same scalar key.
                            foreach( string sLinha in sLinhas )
                            {
                                if (!string.IsNullOrEmpty(sLinha))
                                {
                                    sLogLine += sLinha + Environment.NewLine;
                                    PreencherEstrutura(ref oSTRTxt, sLinha);
                                }
                            }

                            clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, sLogLine + Environment.NewLine);

                            if (!(string.IsNullOrEmpty(oSTRTxt.s001_000)))
                            {
                                if (oSTRTxt.s001_000 == s001_000 || (s001_000 == "PENDENTE"))
                                {
                                    // Collects "key = value" lines for each field taken from the
                                    // request instead of the reply; they are written back only
                                    // when the reply needs confirmation.
                                    lstValorPendente = new List<string>();
                                    double dVlr = 0;
                                    clsResult._Funcao = oSTRTxt.s000_000;

                                    // Each of these fields follows the same rule: the reply value
                                    // wins, otherwise a non-empty request value is used and
                                    // recorded in lstValorPendente.
                                    if (!(string.IsNullOrEmpty(oSTRTxt.s002_000)))
                                    {
                                        clsResult._TEFDocumentoFiscal = oSTRTxt.s002_000;
                                    }
                                    else if (!string.IsNullOrEmpty(this.s002_000))
                                    {
                                        clsResult._TEFDocumentoFiscal = this.s002_000;
                                        lstValorPendente.Add("002-000" + cstSeparaCampos + this.s002_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s003_000)))
                                    {
                                        // Assigning back through the property runs FormatDec again
                                        // on the stripped text; the parsed number is treated as
                                        // hundredths and divided by 100 below, so 1250 gives 12.5,
                                        // and a failed parse leaves 0.
                                        oSTRTxt.s003_000 = oSTRTxt.s003_000.Replace(",", "").Replace(".", "");
                                        double.TryParse(oSTRTxt.s003_000, out dVlr);
                                    }
                                    else if (!string.IsNullOrEmpty(this.s003_000))
                                    {
                                        string sVlrPendente = this.s003_000.Replace(",", "").Replace(".", "");
                                        double.TryParse(sVlrPendente, out dVlr);
                                        lstValorPendente.Add("003-000" + cstSeparaCampos + this.s003_000);
                                    }
                                    clsResult._dVlrTrn = (dVlr / 100);

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s009_000)))
                                    {
                                        clsResult._CdTEFRet = oSTRTxt.s009_000;
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s010_000)))
                                    {
                                        clsResult._TEFRedeAdquirente = oSTRTxt.s010_000;
                                    }
                                    else if (!string.IsNullOrEmpty(s010_000))
                                    {
                                        clsResult._TEFRedeAdquirente = s010_000;
                                        lstValorPendente.Add("010-000" + cstSeparaCampos + s010_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s012_000)))
                                    {
                                        clsResult._NSU = oSTRTxt.s012_000;
                                    }
                                    else if (!string.IsNullOrEmpty(s012_000))
                                    {
                                        clsResult._NSU = s012_000;
                                        lstValorPendente.Add("012-000" + cstSeparaCampos + s012_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s022_000)))
                                    {
                                        clsResult._TEFDataComprovante = oSTRTxt.s022_000;
                                    }
                                    else if (!string.IsNullOrEmpty(s022_000))
                                    {
                                        clsResult._TEFDataComprovante = s022_000;
                                        lstValorPendente.Add("022-000" + cstSeparaCampos + s022_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s023_000)))
                                    {
                                        clsResult._TEFHoraComprovante = oSTRTxt.s023_000;
                                    }
                                    else if (!string.IsNullOrEmpty(s023_000))
                                    {
                                        clsResult._TEFHoraComprovante = s023_000;
                                        lstValorPendente.Add("023-000" + cstSeparaCampos + s023_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s027_000)))
                                    {
                                        clsResult._TEFCodigoControle = oSTRTxt.s027_000;
                                    }
                                    else if (!string.IsNullOrEmpty(s027_000))
                                    {
                                        clsResult._TEFCodigoControle = s027_000;
                                        lstValorPendente.Add("027-000" + cstSeparaCampos + s027_000);
                                    }

                                    if (!(string.IsNullOrEmpty(oSTRTxt.s030_000)))
                                    {
                                        clsResult._MsgTEFRet = oSTRTxt.s030_000;
                                    }

                                    // Approval depends only on the reply code being "0" after
                                    // trimming; a missing 009-000 leaves "" and falls to the
                                    // failure branch.
                                    if ((clsResult._CdTEFRet.Trim() == cstCdTefOk))
                                    {
                                        _bRet = true;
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

                                        // An empty or missing authorization code is replaced by
                                        // the NSU, so the result always carries a non-null value
                                        // there.
                                        clsResult._TEFCodigoAutorizacao = (clsResult._TEFCodigoAutorizacao ?? "").Trim();
                                        if (clsResult._TEFCodigoAutorizacao == string.Empty)
                                            clsResult._TEFCodigoAutorizacao = clsResult._NSU;

                                        // A missing installment field means 1, an unparsable one
                                        // gives 0 from TryParse, and the cast drops any fraction.
                                        if (!string.IsNullOrEmpty(oSTRTxt.s018_000))
                                        {
                                            dVlr = 0;
                                            double.TryParse(oSTRTxt.s018_000, out dVlr);
                                        }
                                        else
                                        {
                                            dVlr = 1;
                                        }
                                        clsResult._TEFQtdeParcelas = (Int32)dVlr;

                                        if (!string.IsNullOrEmpty(oSTRTxt.s040_000))
                                        {
                                            clsResult._TEFNomeCartaoOuAdministradora = oSTRTxt.s040_000;
                                        }
                                        else
                                        {
                                            // Without an explicit card name, the 010-003 code is
                                            // mapped by Descricao_Bandeira, falling back on the
                                            // acquirer network.
                                            clsResult._TEFNomeCartaoOuAdministradora = Descricao_Bandeira(oSTRTxt.s010_003, clsResult._TEFRedeAdquirente);
                                        }

                                        if (!string.IsNullOrEmpty(oSTRTxt.s740_000))
                                        {
                                            clsResult._TEFNumeroCartao = oSTRTxt.s740_000;
                                        }

                                        // TAG10-014
                                        clsResult._TEFCNPJCartaoOuAdministradora = CNPJCartao_Admin(clsResult._TEFNomeCartaoOuAdministradora);
                                        clsResult._SistemaDescAdm = Descricao_Admin(clsResult);
                                        clsResult._SistemaDebCredAdm = DebCred_Admin(clsResult._TEFTipoTransacao);

                                        MontarComprovante(oSTRTxt, ref clsResult);

                                        // An explicit 729-000 decides alone: "2" means
                                        // confirmation is needed and any other value means it is
                                        // not; only when the field is absent does the presence of
                                        // receipt lines decide.
                                        if (!string.IsNullOrEmpty(oSTRTxt.s729_000))
                                        {
                                            clsResult._RequerConfirmacao = (oSTRTxt.s729_000 == "2");
                                        }
                                        else
                                        {
                                            // se nao tiver mensagem da SITEF para confirmar e tiver o comprovante, confirma como se tivesse vindo 'DEFINITIVO'
                                            clsResult._RequerConfirmacao = (clsResult._lsImprimir != null && clsResult._lsImprimir.Count() > 0);
                                        }
                                    }
                                    else
                                    {
                                        _bRet = false;
                                        _Mensagem = "Retorno TEF";
                                        _Resultado = "000001";
                                        clsResult._RequerConfirmacao = false;
                                    }

                                    // No confirmation needed: a failed reply also has its
                                    // end-of-transaction files removed by clsPublicas, a pending
                                    // read reports "800011" so ExecutarPendente deletes the file,
                                    // and a fresh read deletes the file here.
                                    if (clsResult._RequerConfirmacao == false)
                                    {
                                        if (_bRet == false)
                                        {
                                            clsPublicas.DeletarArquivosFimTransacao(sFile);
                                        }

                                        if (s001_000 == "PENDENTE")
                                        {
                                            _bRet = false;
                                            _Mensagem = "";
                                            _Resultado = "800011";
                                        }
                                        else
                                        {
                                            ApagarArquivo(sFile);
                                        }
                                    }
                                    else
                                    {
                                        // Writing the fallback values into the file lets a later
                                        // pending read rebuild the same result from the file
                                        // alone.
                                        if (lstValorPendente != null && lstValorPendente.Count > 0)
                                        {
                                            // The request values used as fallbacks are appended as
                                            // "key = value" lines after the reply content.
                                            File.AppendAllLines(sFile, lstValorPendente);
                                        }

                                        // Only fresh replies are renamed; sFile is passed by ref
                                        // and comes back with the pending name, which is what
                                        // _FileTrn records.
                                        if (s001_000 != "PENDENTE")
                                        {
                                            clsPublicas.RenomearParaPendente(ref sFile, clsResult._lsImprimir);
                                        }
                                        clsResult._FileTrn = sFile;
                                        
                                        // CNF_Automatico runs a whole Executar that overwrites
                                        // _Resultado and _Mensagem, so the values of the sale are
                                        // saved and put back to keep the reply status as this
                                        // method's outcome.
                                        if ((s001_000 != "PENDENTE") && _bCNFAutomatico)
                                        {
                                            if (oSTRTxt.s000_000 == TEF_Funcoes.CRT.ToString())
                                            {
                                                string sResultadoVenda = _Resultado;
                                                string sMensagemVenda = _Mensagem;
                                                CNF_Automatico(ref clsResult);
                                                _Resultado = sResultadoVenda;
                                                _Mensagem = sMensagemVenda;
                                            }
                                        }

                                    }

                                    // The loop ends only here, after a matching file has been
                                    // processed; a non-matching file falls through and is read
                                    // again.
                                    break;
                                }
                            }
                        }
                        catch (Exception EX)
                        {
                            _bRet = false;
                            // Rethrown with an inner prefix; the outer catch adds "LerRetorno: "
                            // in front of it before Executar adds its own.
                            throw new Exception("LerRetorno-2: " + EX.Message);
                        }
                    }
                }
            }
            catch (Exception EX)
            {
                _bRet = false;
                throw new Exception("LerRetorno: " + EX.Message);
            }
            finally
            {
                _oAlert.Stop();
            }

            return _bRet;
        }


        /// <summary>
        /// Fills clsResult._lsImprimir with receipt lines in two blocks chosen by 737-000: an empty
        /// value or "1" or "3" selects the first block, and an empty value or "2" or "3" the
        /// second. Copies are separated by four empty lines and a "&lt;gui&gt;&lt;/gui&gt;" marker.
        /// When both blocks add nothing, the 029-000 lines are used twice with one separator
        /// between them.
        /// </summary>
        private void MontarComprovante(clsTxtArquivo oSTRTxt, ref clsRetornoComprovante clsResult)
        {
            int iQtdeCol = 0;
            const Byte iSaltarLinha = 4;
            if (oSTRTxt != null)
            {
                if (string.IsNullOrEmpty(oSTRTxt.s737_000) || oSTRTxt.s737_000 == "1" || oSTRTxt.s737_000 == "3")
                {   // É p o ECF os comprovantes
                    // A CRT reply with a non-zero 710-000 uses its 711-000 lines, then an empty
                    // line and the separator.
                    if ((oSTRTxt.s000_000 == TEF_Funcoes.CRT.ToString()) && (!string.IsNullOrEmpty(oSTRTxt.s710_000) && (oSTRTxt.s710_000 != "0")))
                    {
                        foreach (var sLinha in oSTRTxt.s711_000)
                            AddInList(clsResult._lsImprimir, sLinha, 0);
                        AddInList(clsResult._lsImprimir, "", 0);
                        AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinha);
                    }

                    // The 713-000 lines come first when 712-000 is non-zero; otherwise the first
                    // 028-001 lines of 029-000, when both 028 fields are present; otherwise all of
                    // 029-000.
                    if ((oSTRTxt.s000_000 == TEF_Funcoes.ADM.ToString()) || (oSTRTxt.s000_000 == TEF_Funcoes.CNC.ToString()) || string.IsNullOrEmpty(oSTRTxt.s710_000) || (oSTRTxt.s710_000 == "0"))
                    {
                        if (!(string.IsNullOrEmpty(oSTRTxt.s712_000)) && oSTRTxt.s712_000 != "0")
                        {
                            foreach (var sLinha in oSTRTxt.s713_000)
                                AddInList(clsResult._lsImprimir, sLinha, 0);
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinha);
                        }
                        else if (!(string.IsNullOrEmpty(oSTRTxt.s028_000)) && !(string.IsNullOrEmpty(oSTRTxt.s028_001)))
                        {
                            //Comprovante PTK Completo
                            iQtdeCol = Publicas.objAUX.IXROVELStrToInt(oSTRTxt.s028_001);
                            for (int i = 0; i <= iQtdeCol - 1; i++)
                                AddInList(clsResult._lsImprimir, oSTRTxt.s029_000[i], 0);
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinha);
                        }
                        else if (oSTRTxt.s029_000 != null)
                        {
                            //Comprovante Partido
                            foreach (var sLinha in oSTRTxt.s029_000)
                                AddInList(clsResult._lsImprimir, sLinha, 0);
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinha);
                        }

                    }
                }
                if (string.IsNullOrEmpty(oSTRTxt.s737_000) || oSTRTxt.s737_000 == "2" || oSTRTxt.s737_000 == "3")
                { // É p o USUARIO os comprovantes
                    //VISA VENDA
                    if (!(string.IsNullOrEmpty(oSTRTxt.s714_000)) && oSTRTxt.s714_000 != "0")
                    {
                        foreach (string sLinha in oSTRTxt.s715_000)
                            AddInList(clsResult._lsImprimir, sLinha, 0);
                    }
                    //Comprovante PTK Completo
                    else if (!(string.IsNullOrEmpty(oSTRTxt.s028_000)) && !(string.IsNullOrEmpty(oSTRTxt.s028_001)))
                    {
                        iQtdeCol =  Publicas.objAUX.IXROVELStrToInt(oSTRTxt.s028_001);
                        // Continues where the first block stopped: with 028-001 equal to 3 and
                        // seven lines, indexes 3 to 6 are added here.
                        for (int i = iQtdeCol; i <= oSTRTxt.s029_000.Count() - 1; i++)
                            AddInList(clsResult._lsImprimir, oSTRTxt.s029_000[i], 0);
                    }
                    else if (oSTRTxt.s029_000 != null)
                    {
                        foreach (string sLinha in oSTRTxt.s029_000)
                            AddInList(clsResult._lsImprimir, sLinha, 0);
                    }

                }

                // Used when no receipt lines came from the blocks above but 029-000 exists, giving
                // two copies of the same text.
                if ((clsResult._lsImprimir == null || clsResult._lsImprimir.Count <= 0) && oSTRTxt.s029_000 != null)
                {
                    //*** Comprovante Proprio, caso nao venha comprovante, deve colocar COMPROVANTE 1 VIA USUARIO E ECF
                    for (int I = 1; I <= 2; I++)
                    {
                        foreach (string sLinha in oSTRTxt.s029_000)
                            AddInList(clsResult._lsImprimir, sLinha, 0);

                        if (I == 1)
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinha);
                    }
                    //*** Comprovante Proprio, caso nao venha comprovante, deve colocar COMPROVANTE 1 VIA USUARIO E ECF - final
                }
            }
        }

        /// <summary>
        /// Builds the request text for one function into sLine. The function's fields go into a new
        /// clsTxtArquivo, then an identifier, identification data and a closing field are added,
        /// and every set property with a key-shaped name is written in sorted order. Returns true
        /// when sLine is non-empty, false for unsupported functions, and rethrows errors with a
        /// prefix.
        /// </summary>
        private bool MontarString(TEF_Funcoes enumFNC, ref clsTxtArquivo oSTRReq)
        {
            string sTamTerminal;
            string sProp;
            bool _bRet = false;

            try
            {
                _oAlert.Display("Aguarde (Montar String)");

                oSTRReq = new clsTxtArquivo();
                sTamTerminal = string.Empty;
                sProp = string.Empty;

                switch (enumFNC)
                {
                    case TEF_Funcoes.ADM:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        break;
                    case TEF_Funcoes.CNC:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        oSTRReq.s002_000 = this.s002_000;
                        // The stripped amount goes through clsTxtArquivo's setter, so the request
                        // holds FormatDec's output for the stripped text.
                        oSTRReq.s003_000 = this.s003_000.Replace(",", "").Replace(".", "");
                        oSTRReq.s010_000 = this.s010_000;
                        oSTRReq.s012_000 = this.s012_000;
                        oSTRReq.s022_000 = this.s022_000;
                        oSTRReq.s023_000 = this.s023_000;
                        break;
                    case TEF_Funcoes.CRT:
                    case TEF_Funcoes.ICI:
                        // The network name picks a variant: "qualid" marks one that is offered to
                        // the operator, and "d-tef" marks one that sends the amount without
                        // separators.
                        if ((this._DsRede.IndexOf("qualid", 0, StringComparison.InvariantCultureIgnoreCase) != -1))
                        {
                            sProp = "Q";
                        }
                        else if ((this._DsRede.IndexOf("d-tef", 0, StringComparison.InvariantCultureIgnoreCase) != -1))
                        {
                            sProp = "D";
                        }

                        // The question defaults to No, and any answer other than Yes drops the
                        // variant back to the plain CRT or ICI request.
                        if (sProp == "Q" && MessageBox.Show("Cartão Qualidade ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != System.Windows.Forms.DialogResult.Yes)
                            sProp = string.Empty;

                        // With the variant chosen, the request is sent as ICI even when CRT was
                        // asked for.
                        if (sProp == "Q")
                        {
                            oSTRReq.s000_000 = TEF_Funcoes.ICI.ToString();
                        }
                        else
                        {
                            oSTRReq.s000_000 = enumFNC.ToString();
                        }

                        oSTRReq.s002_000 = this.s002_000;

                        // Only the "d-tef" variant strips "," and "."; the others send the
                        // formatted amount, and both pass through the nested setter.
                        oSTRReq.s003_000 = (sProp != "D") ? this.s003_000 : this.s003_000.Replace(",", "").Replace(".", "");
                        oSTRReq.s004_000 = this.s004_000;

                        oSTRReq.s210_084 = s210_084;

                        // The variant sends 701-000 = "01"; every other CRT or ICI request sends
                        // 701-034 = "4".
                        if (sProp == "Q")
                        {
                            oSTRReq.s701_000 = "01";
                        }
                        else
                        {
                            oSTRReq.s701_034 = "4";
                        }
                        break;
                    case TEF_Funcoes.CNF:
                    case TEF_Funcoes.NCN:
                        {
                            sProp = "";
                            if ((this._DsRede.IndexOf("d-tef", 0, StringComparison.InvariantCultureIgnoreCase) != -1))
                            {
                                sProp = "D";
                            }
                            
                            oSTRReq.s000_000 = enumFNC.ToString();
                            // 002-000 is copied only when non-empty; the other fields are copied
                            // as they are, and null values are left out when serializing.
                            if (!(string.IsNullOrEmpty(this.s002_000)))
                            {
                                oSTRReq.s002_000 = this.s002_000;
                            }
                            oSTRReq.s010_000 = this.s010_000;
                            oSTRReq.s012_000 = this.s012_000;
                            oSTRReq.s027_000 = this.s027_000;
                            break;
                        }
                    default:
                        // s000_000 stays null here, so the common part below is skipped and the
                        // method returns false with this message in the shared status.
                        this._Resultado = "800010";
                        this._Mensagem = "Funcao TEF Nao Programado: " + enumFNC.ToString();
                        break;
                }

                if (!(string.IsNullOrEmpty(oSTRReq.s000_000)))
                {
                    Type oTipo = oSTRReq.GetType();
                    // The literal is only the default; VarInis gets it by ref and may replace it
                    // with the "CNPJ SH" value from online.ini in the current directory.
                    sProp = "27484198000182";
                    Publicas.objINI.VarInis("Geral", "CNPJ SH", ref sProp, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");
                    // Identifier the reply must echo; "MMddHHmmss" at 14:30:45 on 14 March gives
                    // "0314143045".
                    oSTRReq.s001_000 = DateTime.Now.ToString("MMddHHmmss");
                    // Joins the company number from Publicas.drEmpresa and the value read above as
                    // "1=<first>;2=<second>", both trimmed.
                    oSTRReq.s565_008 = "1=" + Publicas.drEmpresa["NRO_CNPJ"].ToString().Trim() + ";2=" + sProp.Trim();
                    // Named s999_999, this field sorts after every other property, so its line
                    // always ends the request.
                    oSTRReq.s999_999 = "0";

                    sLine = string.Empty;
                    PropertyInfo[] oArrProp = oTipo.GetProperties();
                    // Sorting by property name keeps the written keys in ascending order
                    // regardless of how reflection lists the properties.
                    Array.Sort(oArrProp, (propertyInfo1, propertyInfo2) => propertyInfo1.Name.CompareTo(propertyInfo2.Name));

                    foreach (var oProp in oArrProp)
                    {
                        sProp = oProp.Name;
                        // Only 8-character names with an underscore and a non-null value are
                        // written; "s010_000" becomes "s010-000", then "010-000", giving the line
                        // "010-000 = value". The private backing field is not a property and is
                        // never picked up.
                        if (sProp.Length == 8 && sProp.IndexOf('_') != -1 && oProp.GetValue(oSTRReq, null) != null)
                        {
                            sProp = oProp.Name.Replace("_", "-").Substring(1, 7);
                            sLine += sProp + cstSeparaCampos + oProp.GetValue(oSTRReq, null) + Environment.NewLine;
                        }
                    }

                    // Success means at least one key line was written; with s001_000 and s999_999
                    // always set here, that holds once a function is chosen.
                    _bRet = (!(string.IsNullOrEmpty(sLine)));
                }
            }
            catch (Exception EX)
            {
                _bRet = false;
                throw new Exception("MontarString: " + EX.Message);
            }

            return _bRet;
        }

        /// <summary>
        /// Stores one reply line into oSTRTxt by reflection. The key text becomes a property name
        /// and the value is either set as text or appended to one of the list properties. Keys with
        /// no matching property are ignored, and any exception, such as a key shorter than four
        /// characters making Substring fail, drops the line silently.
        /// </summary>
        private void PreencherEstrutura(ref clsTxtArquivo oSTRTxt, string sLinha)
        {
            PropertyInfo propInfo;

            try
            {
                Type tObject = oSTRTxt.GetType();
                // RetString with the separator is called with 2 for the value part and 1 for the
                // key part; the key variable is reused to hold the property name.
                string sContent = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 2);
                sLinha = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 1);
                // Key "029-001" becomes "s029_001"; trailing spaces are cut from the value but
                // leading ones are kept.
                sLinha = "s" + sLinha.Trim().Replace("-", "_");

                sContent = sContent.TrimEnd();

                string sLinhaShort = sLinha.Substring(0, 5);
                // These four key groups hold receipt text that may span many lines, so they are
                // collected into lists instead of being overwritten.
                if (sLinhaShort == "s029_" || sLinhaShort == "s711_" || sLinhaShort == "s713_" || sLinhaShort == "s715_")
                {
                    if (!string.IsNullOrEmpty(sContent.Trim()))
                    {
                        // A single leading and trailing double quote are removed, so "\"TOTAL\""
                        // is stored as TOTAL.
                        if (sContent.Substring(0, 1) == "\"")
                        {
                            sContent = sContent.Substring(1);
                        }

                        if (sContent.Substring(sContent.Length - 1, 1) == "\"")
                        {
                            sContent = sContent.Substring(0, sContent.Length - 1);
                        }
                    }
                    // Any sub-key of the group lands in its _000 list in file order, so "029-001",
                    // "029-002" and so on build one list of lines.
                    sLinha = sLinha.Substring(0, 5) + "000";
                    propInfo = tObject.GetProperty(sLinha);
                    if (propInfo != null)
                    {
                        IList lstSource = (IList)propInfo.GetValue(oSTRTxt, null);
                        if (lstSource == null)
                        {
                            lstSource = new List<string>();
                        }
                        lstSource.Add(sContent);
                        propInfo.SetValue(oSTRTxt, lstSource, null);
                    }
                }
                else
                {
                    // Scalar keys are set directly, so the last line for a key wins; s003_000
                    // passes through its formatting setter here as well.
                    propInfo = tObject.GetProperty(sLinha);
                    if (propInfo != null)
                    {
                        propInfo.SetValue(oSTRTxt, sContent, null);
                    }
                }
            }
            catch (Exception)
            {
            }

        }

        private bool VerPendente()
        {
            bool _bRet = false;

            try
            {
                _bRet = true;
            }
            catch (Exception EX)
            {
                _bRet = false;
                throw new Exception("VerPendente: " + EX.Message);
            }

            return _bRet;
        }

        #endregion
        #region Nested Types

        /// <summary>
        /// Holds one request or parsed reply: every property named "s" plus three digits, "_" and
        /// three digits stands for the file key with "-" in place of "_". MontarString writes its
        /// non-null values and PreencherEstrutura fills it by name.
        /// </summary>
        private class clsTxtArquivo
        {
            private string _s003_000;

            public string s000_000 { get; set; }
            public string s001_000 { get; set; }
            public string s002_000 { get; set; }
            /// <summary>
            /// Every assignment, whether from the request fields, a reply line or a stripped
            /// amount, is stored as FormatDec returns it.
            /// </summary>
            public string s003_000
            {
                get { return _s003_000; }
                set
                {
                    _s003_000 = Publicas.objAUX.FormatDec(value, 2, true);
                }
            }

            public string s004_000 { get; set; }
            public string s005_000 { get; set; }
            public string s006_000 { get; set; }
            public string s007_000 { get; set; }
            public string s008_000 { get; set; }
            public string s009_000 { get; set; }
            public string s010_000 { get; set; }
            public string s010_001 { get; set; }
            public string s010_003 { get; set; }
            public string s010_004 { get; set; }
            public string s011_000 { get; set; }
            public string s012_000 { get; set; }
            public string s013_000 { get; set; }
            public string s015_000 { get; set; }
            public string s017_000 { get; set; }
            public string s018_000 { get; set; }
            public string s022_000 { get; set; }
            public string s023_000 { get; set; }
            public string s025_000 { get; set; }
            public string s026_000 { get; set; }
            public string s027_000 { get; set; }
            public string s028_000 { get; set; }
            public string s028_001 { get; set; }
            /// <summary>
            /// Filled line by line from all 029 keys of a reply; MontarComprovante indexes it with
            /// the count in 028-001.
            /// </summary>
            public List<string> s029_000 { get; set; }
            public string s030_000 { get; set; }
            public string s032_000 { get; set; }
            public string s033_000 { get; set; }
            public string s034_000 { get; set; }
            public string s035_000 { get; set; }
            public string s036_000 { get; set; }
            public string s037_000 { get; set; }
            public string s038_000 { get; set; }
            public string s039_000 { get; set; }
            public string s040_000 { get; set; }
            public string s041_000 { get; set; }
            public string s042_000 { get; set; }
            public string s043_000 { get; set; }
            public string s047_000 { get; set; }
            public string s048_000 { get; set; }
            public string s050_000 { get; set; }
            public string s050_001 { get; set; }
            public string s050_002 { get; set; }
            public string s150_000 { get; set; }
            public string s150_001 { get; set; }
            public string s150_002 { get; set; }
            public string s160_000 { get; set; }
            public string s160_001 { get; set; }
            public string s200_000 { get; set; }
            public string s200_001 { get; set; }
            public string s200_002 { get; set; }
            public string s200_003 { get; set; }
            public string s200_004 { get; set; }
            public string s202_001 { get; set; }
            public string s202_002 { get; set; }
            public string s202_003 { get; set; }
            public string s202_004 { get; set; }
            public string s202_005 { get; set; }
            public string s203_001 { get; set; }
            public string s203_002 { get; set; }
            public string s203_003 { get; set; }
            public string s203_004 { get; set; }
            public string s204_001 { get; set; }
            public string s204_002 { get; set; }
            public string s204_003 { get; set; }
            public string s205_001 { get; set; }
            public string s205_002 { get; set; }
            public string s205_003 { get; set; }
            public string s210_001 { get; set; }
            public string s210_002 { get; set; }
            public string s210_003 { get; set; }
            public string s210_004 { get; set; }
            public string s210_005 { get; set; }
            public string s210_006 { get; set; }
            public string s210_007 { get; set; }
            public string s210_008 { get; set; }
            public string s210_009 { get; set; }
            public string s210_010 { get; set; }
            public string s210_011 { get; set; }
            public string s210_012 { get; set; }
            public string s210_013 { get; set; }
            public string s210_014 { get; set; }
            public string s210_015 { get; set; }
            public string s210_016 { get; set; }
            public string s210_017 { get; set; }
            public string s210_018 { get; set; }
            public string s210_019 { get; set; }
            public string s210_020 { get; set; }
            public string s210_021 { get; set; }
            public string s210_022 { get; set; }
            public string s210_023 { get; set; }
            public string s210_024 { get; set; }
            public string s210_025 { get; set; }
            public string s210_026 { get; set; }
            public string s210_027 { get; set; }
            public string s210_028 { get; set; }
            public string s210_029 { get; set; }
            public string s210_030 { get; set; }
            public string s210_031 { get; set; }
            public string s210_032 { get; set; }
            public string s210_033 { get; set; }
            public string s210_034 { get; set; }
            public string s210_035 { get; set; }
            public string s210_036 { get; set; }
            public string s210_037 { get; set; }
            public string s210_038 { get; set; }
            public string s210_039 { get; set; }
            public string s210_040 { get; set; }
            public string s210_041 { get; set; }
            public string s210_042 { get; set; }
            public string s210_043 { get; set; }
            public string s210_044 { get; set; }
            public string s210_045 { get; set; }
            public string s210_046 { get; set; }
            public string s210_047 { get; set; }
            public string s210_048 { get; set; }
            public string s210_049 { get; set; }
            public string s210_050 { get; set; }
            public string s210_051 { get; set; }
            public string s210_052 { get; set; }
            public string s210_053 { get; set; }
            public string s210_063 { get; set; }
            public string s210_065 { get; set; }
            public string s210_067 { get; set; }
            public string s210_068 { get; set; }
            public string s210_071 { get; set; }
            public string s210_072 { get; set; }
            public string s210_082 { get; set; }
            public string s210_081 { get; set; }
            public string s210_083 { get; set; }
            public string s210_084 { get; set; }
            public string s210_085 { get; set; }
            public string s210_087 { get; set; }
            public string s250_001 { get; set; }
            public string s250_002 { get; set; }
            public string s250_003 { get; set; }
            public string s250_004 { get; set; }
            public string s250_005 { get; set; }
            public string s250_006 { get; set; }
            public string s250_007 { get; set; }
            public string s250_008 { get; set; }
            public string s300_001 { get; set; }
            public string s400_004 { get; set; }
            public string s400_006 { get; set; }
            public string s500_002 { get; set; }
            public string s501_000 { get; set; }
            public string s501_001 { get; set; }
            public string s502_001 { get; set; }
            public string s503_001 { get; set; }
            public string s504_000 { get; set; }
            public string s504_001 { get; set; }
            public string s504_002 { get; set; }
            public string s504_003 { get; set; }
            public string s504_004 { get; set; }
            public string s504_005 { get; set; }
            public string s504_006 { get; set; }
            public string s504_007 { get; set; }
            public string s506_001 { get; set; }
            public string s510_000 { get; set; }
            public string s511_000 { get; set; }
            public string s512_000 { get; set; }
            public string s514_000 { get; set; }
            public string s530_000 { get; set; }
            public string s535_000 { get; set; }
            public string s540_000 { get; set; }
            public string s565_004 { get; set; }
            public string s565_005 { get; set; }
            public string s565_006 { get; set; }
            public string s565_007 { get; set; }
            public string s565_008 { get; set; }
            public string s565_009 { get; set; }
            public string s565_010 { get; set; }
            public string s570_000 { get; set; }
            public string s600_000 { get; set; }
            public string s601_000 { get; set; }
            public string s602_000 { get; set; }
            public string s701_000 { get; set; }
            public string s701_001 { get; set; }
            public string s701_002 { get; set; }
            public string s701_003 { get; set; }
            public string s701_004 { get; set; }
            public string s701_005 { get; set; }
            public string s701_006 { get; set; }
            public string s701_007 { get; set; }
            public string s701_008 { get; set; }
            public string s701_009 { get; set; }
            public string s701_010 { get; set; }
            public string s701_011 { get; set; }
            public string s701_012 { get; set; }
            public string s701_014 { get; set; }
            public string s701_015 { get; set; }
            public string s701_016 { get; set; }
            public string s701_017 { get; set; }
            public string s701_021 { get; set; }
            public string s701_023 { get; set; }
            public string s701_024 { get; set; }
            public string s701_034 { get; set; }
            public string s701_046 { get; set; }
            public string s701_049 { get; set; }
            public string s702_000 { get; set; }
            public string s704_000 { get; set; }
            public string s704_xxx { get; set; }
            public string s705_000 { get; set; }
            public string s706_000 { get; set; }
            public string s710_000 { get; set; }
            public List<string> s711_000 { get; set; }
            public string s712_000 { get; set; }
            public List<string> s713_000 { get; set; }
            public string s714_000 { get; set; }
            public List<string> s715_000 { get; set; }
            public string s729_000 { get; set; }
            public string s740_000 { get; set; }
            public string s737_000 { get; set; }
            public string s999_999 { get; set; }
        }
        #endregion
    }

}
