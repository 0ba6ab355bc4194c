/*
 * Runs a file-based request/response exchange, plus one JSON call for account registration, all
 * through a single instance that keeps state between calls. MontarString turns the fields of a
 * clsTxtArquivo into "key = value" request text in sLine; CriarArquivo writes that text and waits
 * for a matching .sts file; EsperarArquivo waits for the response; LerRetorno parses it line by
 * line through PreencherEstrutura and fills a clsRetornoComprovante. MontarComprovante builds the
 * receipt lines, and CNF_Automatico can mark a confirmable sale as confirmed inside its own file.
 * ExecutarPendente rereads files left in the response folder the same way. Every method reports
 * through the shared _Resultado and _Mensagem fields, which the public entry points reset first
 * and copy into the result through clsTEF.SetMensagem in their finally blocks.
 */
using System;
using System.Windows.Forms;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.ComponentModel;
using System.Reflection;
using clsTEF.Classes;
using clsTEF.Class.PIX_Matera;
using clsTEF.Class.PIX_Matera.JSON;

namespace clsTEF.Class
{
    /// <summary>
    /// One instance carries the paths, the timeouts, the request values and the last status, so
    /// calls on the same instance see each other's leftovers. _oAlert must be assigned before any
    /// method runs, because every path shows or times a wait on it.
    /// </summary>
    public class clsPIX_Matera
    {
        /// <summary>
        /// Wait window used for status text, for timeouts (its iTimeOut, Start, Stop and bTimeOut)
        /// and for the special-abandon flag bCTRL_ALT_F9 that the polling loops check.
        /// </summary>
        public wfrmAguarde.frmAguarde _oAlert;
        public IWin32Window _Me;

        /// <summary>
        /// Passed to the JSON communicator in JSONCadastrarContas. GetConfiguracao has a ref
        /// parameter with the same name that hides this field, so it fills this field only when a
        /// caller passes this field in.
        /// </summary>
        public clsTransacao oCFG;
        /// <summary>
        /// MontarString searches this text, ignoring case, for "qualid" and "d-tef" to choose how a
        /// CRT request is built.
        /// </summary>
        public string _DsRede;
        /// <summary>
        /// Base name of the response file. ExecutarPendente looks for it directly and also with the
        /// prefixes pend_00_ to pend_19_, all inside _sPathResp.
        /// </summary>
        public string _sFileTrn;
        public string _sPathReq;
        /// <summary>
        /// Folder for response files. CriarArquivo also places the .sts acknowledgement for a
        /// request here, under the request's base name.
        /// </summary>
        public string _sPathResp;
        /// <summary>
        /// Copied into the wait window's iTimeOut by EsperarArquivo, so it is in whatever unit that
        /// window counts.
        /// </summary>
        public int _iTimeOut;
        /// <summary>
        /// When true, LerRetorno confirms a newly read CRT that needs confirmation straight away
        /// through CNF_Automatico, instead of leaving it for an explicit CNF.
        /// </summary>
        public bool _bCNFAutomatico;

        /// <summary>
        /// The s###_### properties hold the caller's values for the request field whose key is the
        /// same digits with a dash, such as 002-000. MontarString copies them into requests.
        /// LerRetorno uses them as fallbacks when a response lacks the field, and CNF_Automatico
        /// overwrites four of them from a transaction.
        /// </summary>
        public string s002_000 { get; set; }
        public string s004_000 { get; set; }
        public string s010_000 { get; set; }
        public string s012_000 { get; set; }
        public string s022_000 { get; set; }
        public string s023_000 { get; set; }
        public string s027_000 { get; set; }
        /// <summary>
        /// Copied only into CRT requests, as key 210-084.
        /// </summary>
        public string s210_084 { get; set; }
        private string _s003_000;
        /// <summary>
        /// Every assignment passes through FormatDec with two decimals. Readers strip commas and
        /// dots before parsing, so the stored text ends up read as whole hundredths: "12,34"
        /// becomes 1234, and LerRetorno then divides by 100 to get 12.34.
        /// </summary>
        public string s003_000
        {
            get { return this._s003_000; }
            set { this._s003_000 = Auxiliares.Publicas.objAUX.FormatDec(value, 2, true); }
        }

        /// <summary>
        /// Starts at 0. The first EsperarArquivo call raises it to 1 and later calls leave it
        /// there, so dNrTrn only shows whether a response wait has happened on this instance.
        /// </summary>
        private int _dNrTrn = 0;
        public int dNrTrn { get { return this._dNrTrn; } }

        /// <summary>
        /// Request text built by MontarString and written as-is by CriarArquivo, so CriarArquivo
        /// must come after a successful MontarString on the same instance.
        /// </summary>
        private string sLine;

        /// <summary>
        /// Shared status message. Helpers set it, and the public entry points copy it into their
        /// result in finally.
        /// </summary>
        private string _Mensagem;
        /// <summary>
        /// Shared status code. "000000" is treated as success, "800011" marks a pending file with
        /// nothing to confirm, and "990001" is set by every catch in the public methods.
        /// </summary>
        private string _Resultado;

        /// <summary>
        /// Sent inside braces as externalIdentifier when registering accounts; HASH is passed
        /// unchanged to the communicator.
        /// </summary>
        public string UUID;
        public string HASH;

        Auxiliares.clsXMLJSonClass oClassJSON = new Auxiliares.clsXMLJSonClass();
        /// <summary>
        /// A response counts as successful only when its 009-000 value, trimmed, equals this text.
        /// </summary>
        const string cstCdTefOk = "0";
        /// <summary>
        /// Separates key from value in every request line, in every line appended to a response
        /// file, and when PreencherEstrutura splits response lines.
        /// </summary>
        const string cstSeparaCampos = " = ";
        const string cstMsgAbandonado = "(AC) Abandonado Pelo Operador [ESC]";
        const string cstMsgAbandonadoEspecial = "(AC) Abandonado Pelo Operador [ESP]";
        const string cstMsgTimeOut = "ClienteSitef Fora do Ar !";
        const string cstTimeOutLerArquivo = "Nao Foi Possivel Ler Arquivo de Resposta !";

        /// <summary>
        /// Member names are written as text into the 000-000 field and compared with response text,
        /// so renaming a member changes what is written to and matched in the files.
        /// </summary>
        public enum TEF_Funcoes
        {
            Nenhum = 0,
            ADM = 1,
            CNF = 2,
            CRT = 3,
            PENDENTE = 4,
            CNC = 5,
            NCN = 6,
            CDP = 7,
        };

        /// <summary>
        /// Resets the status to 800010 with an empty message, shows the wait window, and always
        /// reports the final status through SetMensagem in finally. It returns false unless a
        /// branch sets otherwise, and an exception turns into 990001 with the message prefixed by
        /// "Executar: ".
        /// </summary>
        public bool Executar(TEF_Funcoes enumFNC, ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            clsResult = new clsRetornoComprovante();
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");
                switch (enumFNC)
                {

                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this._Resultado = "990001";
                this._Mensagem = "Executar: " + ex.Message;
            }
            finally
            {
                // Runs even after an exception, so the caller's result always carries the code and
                // message left in the shared fields.
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Each member carries its display text in a Description attribute.
        /// </summary>
        public enum TEF_Funcoes_Adm
        {
            [Description("Cadastrar Contas")]
            CadastrarContas,
            [Description("Relatórios")]
            Relatorios
        };
        /// <summary>
        /// Same reset-and-report pattern as Executar. CadastrarContas delegates to
        /// JSONCadastrarContas, which sets the status itself, and any other option leaves 800010
        /// with a notice message.
        /// </summary>
        public bool ExecutarADM(TEF_Funcoes_Adm enumFNC, ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            clsResult = new clsRetornoComprovante();
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");

                if (enumFNC == TEF_Funcoes_Adm.CadastrarContas)
                {
                    // JSONCadastrarContas catches its own errors, so this catch only sees failures
                    // raised outside it, such as in the wait window.
                    bRetorno = JSONCadastrarContas(ref clsResult);
                }
                else
                {
                    this._Resultado = "800010";
                    this._Mensagem = "Opção em Desenvolvimento !";
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this._Resultado = "990001";
                this._Mensagem = "ExecutarADM: " + ex.Message;
            }
            finally
            {
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Scans the response folder for leftover transaction files and rereads each one in pending
        /// mode. Files that need confirmation are added to lstPendentes, which is created if null,
        /// and files with nothing to confirm are deleted. The result of the last file read, or of
        /// the error that stopped the scan, is returned with the final status.
        /// </summary>
        public clsRetornoComprovante ExecutarPendente(ref List<clsRetornoComprovante> lstPendentes)
        {
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            string sTmp;
            List<string> lsAux = null;

            this._Resultado = "000001";
            this._Mensagem = "";
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";
            try
            {
                _oAlert.Display("Aguarde");

                // Checks 21 candidates in order: first the plain name at i = 20, then pend_19_
                // down to pend_00_. With _sFileTrn "resp.001", i = 5 looks for pend_05_resp.001 in
                // _sPathResp.
                for (int i = 20; i >= 0; i--)
                {
                    if (i == 20)
                    {
                        sTmp = this._sFileTrn;
                    }
                    else
                    {
                        sTmp = "pend_" + i.ToString().PadLeft(2, '0') + "_" + this._sFileTrn;
                    }
                    sTmp = Path.Combine(this._sPathResp, sTmp);
                    if (File.Exists(sTmp))
                    {
                        // A fresh result and status for each file, so fields from an earlier file
                        // do not leak into this one.
                        clsResult = new clsRetornoComprovante();
                        this._Resultado = "000001";
                        this._Mensagem = "";
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";

                        // PENDENTE makes LerRetorno accept the file whatever its 001-000 value is.
                        LerRetorno(sTmp, clsPIX_Matera.TEF_Funcoes.PENDENTE.ToString(), ref clsResult);
                        // LerRetorno does not set clsResult._Resultado, so this call is what
                        // carries the file's outcome into the field tested next.
                        clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
                        if (clsResult._Resultado == "000000")
                        {
                            // CNF_Automatico appends "000-000 = CNF" to a file it confirms, and
                            // the later line wins on reread, so a confirmable file whose function
                            // now reads CNF counts as already finished.
                            clsResult._TrnFinalizado = (clsResult._RequerConfirmacao && clsResult._Funcao == TEF_Funcoes.CNF.ToString());
                            if (clsResult._RequerConfirmacao)
                            {
                                if (lstPendentes == null) lstPendentes = new List<clsRetornoComprovante>();
                                lstPendentes.Add(clsResult);
                            }
                            else
                            {
                                ApagarArquivo(clsResult._FileTrn);
                            }
                        }
                        else if (clsResult._Resultado != "800011")
                        {
                            break;
                        }
                        else
                        {
                            // In pending mode LerRetorno reports 800011 without deleting the file,
                            // so it is removed here, and the status returns to 000001 so a last
                            // file of this kind does not leave 800011 as the final result.
                            ApagarArquivo(sTmp);
                            this._Resultado = "000001";
                        }
                        // Clears the return code and message on the stored result after handling
                        // the file.
                        clsResult._CdTEFRet = "";
                        clsResult._MsgTEFRet = "";
                    }
                }
            }
            catch (Exception ex)
            {
                this._Resultado = "990001";
                this._Mensagem = "Executar: " + ex.Message;
            }
            finally
            {
                if (lsAux != null) clsResult._lsMsg = lsAux;
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return clsResult;
        }

        /// <summary>
        /// Reads the URL for the section "TEF " plus _DsTef, trimmed, through the Configuracao
        /// helper, and succeeds only when the URL is non-empty. On failure, including an exception,
        /// the ref argument is set to null in finally, so callers must check the return value
        /// before using it.
        /// </summary>
        public bool GetConfiguracao(ref clsTransacao oCFG, ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            clsResult = new clsRetornoComprovante();
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                // Creates the target when none is passed, so the URL read has an object to write
                // into.
                if (oCFG == null) oCFG = new clsTransacao();

                Almevik.ProPublicas.Configuracao(null, ("TEF " + clsPublicas._DsTef).Trim(), 
                    "URL", ref oCFG.URL, Almevik.ProPublicas.ConfiguracaoEnum.Estacao, "", Almevik.ProPublicas.sCodLoja, 
                    Auxiliares.Auxiliar.TipoConexao.cnSQL, "RW");

                oCFG.ApiAccessKey = "YOUR_API_ACCESS_KEY";
                oCFG.mediatorAccountId = "YOUR_MEDIATOR_ACCOUNT_ID";
                oCFG.SecretKey = "YOUR_SECRET_KEY";

                // Only the URL decides success; a missing URL gives code 000010 with a message to
                // check the settings.
                bRetorno = string.IsNullOrEmpty(oCFG.URL) == false;
                if (bRetorno == false)
                {
                    this._Resultado = "000010";
                    this._Mensagem = "Verifique as Configurações !";
                }
                else
                {
                    this._Resultado = "000000";
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                this._Resultado = "990001";
                this._Mensagem = "GetConfiguracao: " + ex.Message;
            }
            finally
            {
                // Setting the argument to null on failure means a caller cannot go on with partly
                // filled settings.
                if (bRetorno == false) oCFG = null;
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Appends iSaltarLinhas empty lines, then the content only if it is non-empty. With 0 it
        /// appends the content as-is, even when empty. For example ("&lt;gui&gt;&lt;/gui&gt;", 4)
        /// adds four empty lines and then the marker, while ("", 0) adds one empty line.
        /// </summary>
        private void AddInList(List<string> lstStr, string sConteudo, int iSaltarLinhas)
        {
            if (lstStr == null) lstStr = new List<string>();
            if (iSaltarLinhas > 0)
            {
                for (int i = 1; i <= iSaltarLinhas; i++)
                {
                    lstStr.Add("");
                }
                if (string.IsNullOrEmpty(sConteudo) == false) lstStr.Add(sConteudo);
            }
            else
            {
                lstStr.Add(sConteudo);
            }
        }

        /// <summary>
        /// Skips null or empty names and swallows any delete error, so a missing or locked file
        /// never interrupts the flow around it.
        /// </summary>
        private void ApagarArquivo(string sFile)
        {
            try
            {
                if (string.IsNullOrEmpty(sFile) == false) File.Delete(sFile);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Appends one "key = value" line to an existing file, for example "000-000 = CNF". Because
        /// PreencherEstrutura lets the last occurrence of a key win, the appended value overrides
        /// the original whenever the file is read again.
        /// </summary>
        private void AtualizarCNF(string sFile, string sCampo, string sConteudo)
        {
            string sLinha = string.Empty;
            sLinha = sCampo + cstSeparaCampos + sConteudo + Environment.NewLine;
            File.AppendAllText(sFile, sLinha);
        }

        /// <summary>
        /// Confirms a transaction inside its own file. When confirmation is required it first
        /// copies the document, network, NSU and control code into this instance's fields. It then
        /// marks the transaction finished and appends "000-000 = CNF" to _FileTrn. Like the public
        /// methods it resets the shared _Resultado and _Mensagem at entry, and it returns true when
        /// its local result code is 000000.
        /// </summary>
        private bool CNF_Automatico(ref clsRetornoComprovante clsTrn)
        {
            clsRetornoComprovante clsResult = new clsRetornoComprovante();
            bool bRetorno = false;
            this._Resultado = "800010";
            this._Mensagem = string.Empty;
            clsResult._CdTEFRet = "";
            clsResult._MsgTEFRet = "";

            try
            {
                _oAlert.Display("Aguarde");
                // These four fields are the ones MontarString reads for a CNF or NCN request, so
                // after this call the instance holds the values that identify this transaction.
                if (clsTrn._RequerConfirmacao)
                {
                    this.s002_000 = clsTrn._TEFDocumentoFiscal;
                    this.s010_000 = clsTrn._TEFRedeAdquirente;
                    this.s012_000 = clsTrn._NSU;
                    this.s027_000 = clsTrn._TEFCodigoControle;
                    clsResult._Resultado = "000000";
                }
                else
                {
                    clsResult._Resultado = "000000";
                }

                if (clsResult._Resultado == "000000")
                {
                    clsTrn._TrnFinalizado = true;
                    // This appended line is what later makes ExecutarPendente see the file's
                    // function as CNF and set _TrnFinalizado.
                    AtualizarCNF(clsTrn._FileTrn, "000-000", TEF_Funcoes.CNF.ToString());
                }
            }
            catch (Exception ex)
            {
                this._Resultado = "990001";
                this._Mensagem = "CNF_Automatico: " + ex.Message;
            }
            finally
            {
                bRetorno = (clsResult._Resultado == "000000");
                clsTEF.SetMensagem(ref clsResult, this._Resultado, this._Mensagem, "");
            }

            return bRetorno;
        }

        /// <summary>
        /// Maps a card or administrator name, upper-cased, to a fixed 14-digit string by substring
        /// tests, or returns "" when the name is empty or nothing matches. The first four tests are
        /// independent ifs, and the last chain is an if/else chain, so a later match overwrites an
        /// earlier one: a name containing both "MASTER" and "VISA" gets the VISA value. "ELO"
        /// matches only when followed by a space or an underscore.
        /// </summary>
        private string CNPJCartao_Admin(string sNomeCrtAdm)
        {
            string sRetorno = "";
            if (string.IsNullOrEmpty(sNomeCrtAdm) == false)
            {
                sNomeCrtAdm = sNomeCrtAdm.ToUpper();
                if (sNomeCrtAdm.IndexOf("AMERIC") != -1 || sNomeCrtAdm.IndexOf("AMEX") != -1) sRetorno = "60419645000195";
                if (sNomeCrtAdm.IndexOf("MAESTRO") != -1 || sNomeCrtAdm.IndexOf("MASTER") != -1) sRetorno = "00891937000102";
                if (sNomeCrtAdm.IndexOf("SENF") != -1 || sNomeCrtAdm.IndexOf("PARAT") != -1) sRetorno = "03877288000175";
                if (sNomeCrtAdm.IndexOf("UNICAR") != -1 || sNomeCrtAdm.IndexOf("TRICARD") != -1) sRetorno = "61071387000161";
                if (sNomeCrtAdm.IndexOf("VISA") != -1 ||
                    sNomeCrtAdm.IndexOf("ELO ") != -1 ||
                    sNomeCrtAdm.IndexOf("ELO_") != -1) sRetorno = "01027058000191";
                else if (sNomeCrtAdm.IndexOf("CABAL") != -1) sRetorno = "03766873000106";
                else if (sNomeCrtAdm.IndexOf("GOODC") != -1) sRetorno = "08273364000238";
                else if (sNomeCrtAdm.IndexOf("HIPER") != -1) sRetorno = "03012230000169";
                else if (sNomeCrtAdm.IndexOf("PERN") != -1) sRetorno = "43180355000112";
                else if (sNomeCrtAdm.IndexOf("PERSON") != -1) sRetorno = "04376768000115";
                else if (sNomeCrtAdm.IndexOf("QUALI") != -1) sRetorno = "02576670000186";
                else if (sNomeCrtAdm.IndexOf("RENN") != -1) sRetorno = "90055609000150";
                else if (sNomeCrtAdm.IndexOf("SODEX") != -1) sRetorno = "69034668000156";
                else if (sNomeCrtAdm.IndexOf("SOROC") != -1) sRetorno = "60114865000100";
                else if (sNomeCrtAdm.IndexOf("TELEN") != -1) sRetorno = "41922550000145";
                else if (sNomeCrtAdm.IndexOf("TICKET") != -1) sRetorno = "47866934000174";
            }
            return sRetorno;
        }

        /// <summary>
        /// Parses the transaction type and maps 10 to 19 to "1" and 20 to 29 to "2". Anything else,
        /// including text that does not parse (which reads as 0), gives "0"; for example "21" gives
        /// "2" and "05" gives "0".
        /// </summary>
        private string DebCred_Admin(string sTpTransacao)
        {
            string sRetorno = "0";
            if (string.IsNullOrEmpty(sTpTransacao) == false)
            {
                int iVlr;
                int.TryParse(sTpTransacao, out iVlr);
                if (iVlr >= 10 && iVlr <= 19) sRetorno = "1";
                else if (iVlr >= 20 && iVlr <= 29) sRetorno = "2";
            }
            return sRetorno;
        }

        /// <summary>
        /// Builds "&lt;name&gt;-&lt;category&gt;", using the card name or, when that is empty, the
        /// acquiring network. The category comes from the tens of the transaction type: "VISA" with
        /// type "12" gives "VISA-CRÉDITO", type "85" gives "VISA-85", and an empty type gives
        /// "VISA-NAO DEFINIDO". Text that does not parse reads as 0 and so gives "ADM".
        /// </summary>
        private string Descricao_Admin(clsRetornoComprovante oDados)
        {
            string sRetorno = string.IsNullOrEmpty(oDados._TEFNomeCartaoOuAdministradora)
                ? oDados._TEFRedeAdquirente : oDados._TEFNomeCartaoOuAdministradora;
            int iVlrTipoTransacao = 0;
            if (string.IsNullOrEmpty(sRetorno)) sRetorno = string.Empty;
            sRetorno += "-";
            if (string.IsNullOrEmpty(oDados._TEFTipoTransacao) == false)
            {
                int.TryParse(oDados._TEFTipoTransacao, out iVlrTipoTransacao);
                if (iVlrTipoTransacao >= 0 && iVlrTipoTransacao <= 9) sRetorno += "ADM";
                else if (iVlrTipoTransacao >= 10 && iVlrTipoTransacao <= 19) sRetorno += "CRÉDITO";
                else if (iVlrTipoTransacao >= 20 && iVlrTipoTransacao <= 29) sRetorno += "DÉBITO";
                else if (iVlrTipoTransacao >= 30 && iVlrTipoTransacao <= 39) sRetorno += "OUT";
                else if (iVlrTipoTransacao >= 40 && iVlrTipoTransacao <= 49) sRetorno += "CDC";
                else if (iVlrTipoTransacao >= 50 && iVlrTipoTransacao <= 59) sRetorno += "CNV";
                else if (iVlrTipoTransacao >= 60 && iVlrTipoTransacao <= 69) sRetorno += "VOU";
                else if (iVlrTipoTransacao >= 70 && iVlrTipoTransacao <= 79) sRetorno += "CEC";
                else sRetorno += iVlrTipoTransacao.ToString().PadLeft(2, '0');
            }
            else
            {
                sRetorno += "NAO DEFINIDO";
            }
            return sRetorno;
        }

        /// <summary>
        /// Writes sLine to sFile and waits up to 7 wait-window units for the acknowledgement file
        /// with the same base name and extension .sts in _sPathResp. Returns whether the
        /// acknowledgement arrived. On a timeout or an error the request file is deleted in
        /// finally, and errors are rethrown with a descriptive prefix.
        /// </summary>
        private bool CriarArquivo(string sFile)
        {
            bool bRetorno = false;
            try
            {
                _oAlert.Display("Aguarde (Criar Solicitacao)");
                string sSTS = Path.Combine(this._sPathResp, Path.GetFileNameWithoutExtension(sFile) + ".sts");
                // Old request and acknowledgement files are removed first, so a stale .sts cannot
                // be taken as the answer to this request.
                ApagarArquivo(sFile);
                ApagarArquivo(sSTS);
                File.WriteAllText(sFile, sLine);
                // The request is logged with the "AC >>" marker and the time before waiting.
                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "AC >> " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine + sLine);
                bRetorno = EsperarSTS(sSTS, 7);
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("(AC) Erro Ao Criar Arquivos de Solicitacao" + Environment.NewLine + ex.Message);
            }
            finally
            {
                // This runs on exceptions too, because bRetorno is still false then, so a request
                // that was never acknowledged is not left behind.
                if (bRetorno == false) ApagarArquivo(sFile);
            }

            return bRetorno;
        }

        /// <summary>
        /// Polls for sFile, calling Application.DoEvents and sleeping 10 ms per pass so the window
        /// keeps responding. It stops on the special-abandon flag, then on a timeout, and otherwise
        /// when the file exists; the abandon flag is checked first, so it wins when both happen.
        /// Returns true only when the file appeared, and errors are rethrown with the
        /// "EsperarArquivo: " prefix.
        /// </summary>
        private bool EsperarArquivo(string sFile)
        {
            bool bRetorno = false;
            try
            {
                _oAlert.iTimeOut = this._iTimeOut;
                _oAlert.sMsgPadrao = "Aguardando Resposta do ClienteSitef";
                _oAlert.sTpMsg = "2";
                _oAlert.Start();

                while (bRetorno == false)
                {
                    Application.DoEvents();

                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        this._Mensagem = cstMsgAbandonadoEspecial;
                        break;
                    }
                    else if (_oAlert.bTimeOut)
                    {
                        this._Mensagem = cstMsgTimeOut;
                        break;
                    }
                    else if (File.Exists(sFile))
                    {
                        bRetorno = true;
                    }
                    System.Threading.Thread.Sleep(10);
                }

                // Only a give-up that left a message changes the status to 800010 and shows that
                // message for half a second.
                if (bRetorno == false && string.IsNullOrEmpty(this._Mensagem) == false)
                {
                    this._Resultado = "800010";
                    _oAlert.Display(this._Mensagem);
                    System.Threading.Thread.Sleep(500);
                }
                if (this._dNrTrn == 0)
                {
                    this._dNrTrn++;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                throw new Exception("EsperarArquivo: " + ex.Message);
            }
            finally
            {
                // Stopping the wait window in finally keeps its timer from running past this wait,
                // even after an exception.
                _oAlert.Stop();
            }

            return bRetorno;
        }

        /// <summary>
        /// Same polling pattern as EsperarArquivo, but with a caller-given timeout and no abandon
        /// check. On a timeout it sets 800010 with the offline message. The acknowledgement file is
        /// deleted in finally whatever the outcome, so each .sts is consumed once.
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
                while (bRetorno == false)
                {
                    Application.DoEvents();

                    if (_oAlert.bTimeOut)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstMsgTimeOut;
                        _oAlert.Display(this._Mensagem);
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
                ApagarArquivo(sFile);
            }

            return bRetorno;
        }

        /// <summary>
        /// Waits up to 10 wait-window units for sFile, then reads it into clsResult when its
        /// 001-000 equals s001_000, or whatever that value is when s001_000 is "PENDENTE". A file
        /// that exists but does not match is read again on the next pass until it matches, times
        /// out or is abandoned. Returns true only when the 009-000 code is "0" and the file is not
        /// being read in pending mode without a need for confirmation. It also decides the file's
        /// fate: deleted, renamed as pending, or confirmed automatically.
        /// </summary>
        private bool LerRetorno(string sFile, string s001_000, ref clsRetornoComprovante clsResult)
        {
            clsTxtArquivo oSTRResp;
            bool bRetorno = false;
            try
            {
                _oAlert.iTimeOut = 10;
                _oAlert.sMsgPadrao = "Verificando Resposta do ClienteSitef";
                _oAlert.sTpMsg = "0";
                _oAlert.Start();

                clsResult._CdTEFRet = "";
                clsResult._MsgTEFRet = "";

                while (true)
                {
                    Application.DoEvents();

                    if (_oAlert.bCTRL_ALT_F9)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstMsgAbandonadoEspecial;
                        _oAlert.Display(this._Mensagem);
                        System.Threading.Thread.Sleep(500);
                        break;
                    }
                    else if (_oAlert.bTimeOut)
                    {
                        this._Resultado = "800010";
                        this._Mensagem = cstTimeOutLerArquivo;
                        _oAlert.Display(this._Mensagem);
                        System.Threading.Thread.Sleep(500);
                        break;
                    }
                    else if (File.Exists(sFile))
                    {
                        try
                        {
                            double dVlr;
                            string sTmp;
                            string[] sLines = null;
                            // All lines are read at once. Non-empty ones are logged together under
                            // the "TF <<" marker and parsed in order, so a repeated key keeps its
                            // last value.
                            sLines = File.ReadAllLines(sFile);

                            oSTRResp = new clsTxtArquivo();
                            List<string> lsAux;

                            sTmp = "TF << " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine;
                            foreach (string sLinha in sLines)
                            {
                                if (string.IsNullOrEmpty(sLinha) == false)
                                {
                                    sTmp += sLinha + Environment.NewLine;
                                    PreencherEstrutura(ref oSTRResp, sLinha);
                                }
                            }
                            clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, sTmp + Environment.NewLine);

                            // A response without 001-000 is never accepted, even in pending mode.
                            if (string.IsNullOrEmpty(oSTRResp.s001_000) == false)
                            {
                                if (oSTRResp.s001_000 == s001_000 || s001_000 == clsPIX_Matera.TEF_Funcoes.PENDENTE.ToString())
                                {
                                    lsAux = new List<string>();
                                    dVlr = 0;
                                    clsResult._Funcao = oSTRResp.s000_000;

                                    // Each identifying field prefers the response's value. When
                                    // the response lacks it, the instance value is used and also
                                    // queued in lsAux as a "key = value" line for appending to the
                                    // file.
                                    if (string.IsNullOrEmpty(oSTRResp.s002_000) == false)
                                    {
                                        clsResult._TEFDocumentoFiscal = oSTRResp.s002_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s002_000) == false)
                                    {
                                        clsResult._TEFDocumentoFiscal = this.s002_000;
                                        lsAux.Add("002-000" + cstSeparaCampos + this.s002_000);
                                    }

                                    // Separators are removed and the digits parsed as hundredths:
                                    // a text of 12,34 becomes 1234 and then 12.34. The value also
                                    // passes through the s003_000 setter again, and text that does
                                    // not parse leaves 0.
                                    if (string.IsNullOrEmpty(oSTRResp.s003_000) == false)
                                    {
                                        oSTRResp.s003_000 = oSTRResp.s003_000.Replace(",", "").Replace(".", "");
                                        double.TryParse(oSTRResp.s003_000, out dVlr);
                                    }
                                    else if (string.IsNullOrEmpty(this.s003_000) == false)
                                    {
                                        sTmp = this.s003_000.Replace(",", "").Replace(".", "");
                                        double.TryParse(sTmp, out dVlr);
                                        lsAux.Add("003-000" + cstSeparaCampos + this.s003_000);
                                    }
                                    // dVlr was reset to 0 above, so a response and an instance
                                    // both without an amount give 0.
                                    clsResult._dVlrTrn = (dVlr / 100);

                                    if (string.IsNullOrEmpty(oSTRResp.s009_000) == false)
                                    {
                                        clsResult._CdTEFRet = oSTRResp.s009_000;
                                    }
                                    if (string.IsNullOrEmpty(oSTRResp.s010_000) == false)
                                    {
                                        clsResult._TEFRedeAdquirente = oSTRResp.s010_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s010_000) == false)
                                    {
                                        clsResult._TEFRedeAdquirente = this.s010_000;
                                        lsAux.Add("010-000" + cstSeparaCampos + this.s010_000);
                                    }

                                    if (string.IsNullOrEmpty(oSTRResp.s012_000) == false)
                                    {
                                        clsResult._NSU = oSTRResp.s012_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s012_000) == false)
                                    {
                                        clsResult._NSU = this.s012_000;
                                        lsAux.Add("012-000" + cstSeparaCampos + this.s012_000);
                                    }

                                    if (string.IsNullOrEmpty(oSTRResp.s022_000) == false)
                                    {
                                        clsResult._TEFDataComprovante = oSTRResp.s022_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s022_000) == false)
                                    {
                                        clsResult._TEFDataComprovante = this.s022_000;
                                        lsAux.Add("022-000" + cstSeparaCampos + this.s022_000);
                                    }

                                    if (string.IsNullOrEmpty(oSTRResp.s023_000) == false)
                                    {
                                        clsResult._TEFHoraComprovante = oSTRResp.s023_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s023_000) == false)
                                    {
                                        clsResult._TEFHoraComprovante = this.s023_000;
                                        lsAux.Add("023-000" + cstSeparaCampos + this.s023_000);
                                    }

                                    if (string.IsNullOrEmpty(oSTRResp.s027_000) == false)
                                    {
                                        clsResult._TEFCodigoControle = oSTRResp.s027_000;
                                    }
                                    else if (string.IsNullOrEmpty(this.s027_000) == false)
                                    {
                                        clsResult._TEFCodigoControle = this.s027_000;
                                        lsAux.Add("027-000" + cstSeparaCampos + this.s027_000);
                                    }

                                    if (string.IsNullOrEmpty(oSTRResp.s030_000) == false)
                                    {
                                        clsResult._MsgTEFRet = oSTRResp.s030_000;
                                    }

                                    // _CdTEFRet starts as "", so a response without 009-000 takes
                                    // the failure path.
                                    if (clsResult._CdTEFRet.Trim() == clsPIX_Matera.cstCdTefOk)
                                    {
                                        bRetorno = true;

                                        this._Mensagem = "";
                                        this._Resultado = "000000";

                                        if (string.IsNullOrEmpty(oSTRResp.s011_000) == false)
                                        {
                                            clsResult._TEFTipoTransacao = oSTRResp.s011_000;
                                        }

                                        if (string.IsNullOrEmpty(oSTRResp.s013_000) == false)
                                        {
                                            clsResult._TEFCodigoAutorizacao = oSTRResp.s013_000;
                                        }

                                        if (string.IsNullOrEmpty(oSTRResp.s018_000) == false)
                                        {
                                            // The installment count is parsed as a number and
                                            // truncated. A missing value means 1, and an
                                            // unparsable one gives 0.
                                            dVlr = 0;
                                            double.TryParse(oSTRResp.s018_000, out dVlr);
                                            clsResult._TEFQtdeParcelas = (int)dVlr;
                                        }
                                        else
                                        {
                                            clsResult._TEFQtdeParcelas = 1;
                                        }

                                        if (string.IsNullOrEmpty(oSTRResp.s040_000) == false)
                                        {
                                            clsResult._TEFNomeCartaoOuAdministradora = oSTRResp.s040_000;
                                        }
                                        else
                                        {
                                            // Without 040-000 the card name falls back to the
                                            // network, so the derived values below still have a
                                            // name to work from.
                                            clsResult._TEFNomeCartaoOuAdministradora = clsResult._TEFRedeAdquirente;
                                        }

                                        if (string.IsNullOrEmpty(oSTRResp.s740_000) == false)
                                        {
                                            clsResult._TEFNumeroCartao = oSTRResp.s740_000;
                                        }

                                        // These three depend on the card name and transaction type
                                        // set just above, so they must stay after those
                                        // assignments.
                                        clsResult._TEFCNPJCartaoOuAdministradora = this.CNPJCartao_Admin(clsResult._TEFNomeCartaoOuAdministradora);
                                        clsResult._SistemaDescAdm = this.Descricao_Admin(clsResult);
                                        clsResult._SistemaDebCredAdm = this.DebCred_Admin(clsResult._TEFTipoTransacao);
                                        // The receipt lines built here are what decides
                                        // confirmation when 729-000 is absent.
                                        MontarComprovante(oSTRResp, ref clsResult);
                                        // An explicit 729-000 decides: "2" requires confirmation
                                        // and any other value does not. Without it, confirmation
                                        // is required whenever receipt lines were built.
                                        if (string.IsNullOrEmpty(oSTRResp.s729_000) == false)
                                            clsResult._RequerConfirmacao = (oSTRResp.s729_000 == "2");
                                        else
                                            clsResult._RequerConfirmacao = clsResult._lsImprimir != null && clsResult._lsImprimir.Count() > 0;
                                    }
                                    else
                                    {
                                        // The failure path never requires confirmation, so the
                                        // branch below always cleans up its files.
                                        bRetorno = false;

                                        this._Mensagem = "Retorno TEF";
                                        this._Resultado = "000001";
                                        clsResult._RequerConfirmacao = false;
                                    }

                                    // Failed responses have their end-of-transaction files
                                    // removed. In pending mode the file is left in place and
                                    // 800011 is returned with false so ExecutarPendente deletes
                                    // it; otherwise the response file is deleted here.
                                    if (clsResult._RequerConfirmacao == false)
                                    {
                                        if (bRetorno == false) clsPublicas.DeletarArquivosFimTransacao(sFile);

                                        if (s001_000 == TEF_Funcoes.PENDENTE.ToString())
                                        {
                                            bRetorno = false;
                                            this._Mensagem = "";
                                            this._Resultado = "800011";
                                        }
                                        else
                                            ApagarArquivo(sFile);
                                    }
                                    else
                                    {
                                        // Values filled from this instance are appended as keyed
                                        // field lines, so the file keeps its own copy of them when it is
                                        // reread later as a pending transaction.
                                        if (lsAux != null && lsAux.Count > 0) File.AppendAllLines(sFile, lsAux);
                                        // Outside pending mode the file is renamed as pending. The
                                        // call takes sFile by ref, so _FileTrn below records the
                                        // path after renaming.
                                        if (s001_000 != TEF_Funcoes.PENDENTE.ToString())
                                            clsPublicas.RenomearParaPendente(ref sFile, clsResult._lsImprimir);

                                        clsResult._FileTrn = sFile;

                                        // Automatic confirmation applies only to a newly read CRT,
                                        // never to files reread by ExecutarPendente.
                                        if (s001_000 != TEF_Funcoes.PENDENTE.ToString() && this._bCNFAutomatico && oSTRResp.s000_000 == clsPIX_Matera.TEF_Funcoes.CRT.ToString())
                                        {
                                            CNF_Automatico(ref clsResult);
                                        }
                                    }
                                    // A matching file ends the wait whatever its outcome, because
                                    // the loop only stops on a match, an abandon or a timeout.
                                    break;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            bRetorno = false;
                            // The inner wrapper adds "LerRetorno-2: " and the outer catch adds
                            // "LerRetorno: ", so read errors reach callers with both prefixes.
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
            }

            return bRetorno;
        }

        /// <summary>
        /// Fills clsResult._lsImprimir from the parsed response. 737-000 picks the parts: empty or
        /// "3" gives both, "1" the first and "2" the second. The first part comes from the 711-000
        /// lines for a CRT with a non-zero 710-000, and otherwise, for ADM, CNC or a zero or
        /// missing 710-000, from 713-000 or the 029-000 lines. The second part comes from 715-000
        /// or 029-000, and when nothing was gathered the 029-000 lines are added twice.
        /// </summary>
        private void MontarComprovante(clsTxtArquivo oSTRTxt, ref clsRetornoComprovante clsResult)
        {
            int iMax;

            if (oSTRTxt != null)
            {
                // Each first-part block ends with four empty lines and the "<gui></gui>" marker
                // line.
                int iSalto = 4;
                if (string.IsNullOrEmpty(oSTRTxt.s737_000)
                    || oSTRTxt.s737_000 == "1"
                    || oSTRTxt.s737_000 == "3")
                {

                    if (oSTRTxt.s000_000 == clsPIX_Matera.TEF_Funcoes.CRT.ToString() && string.IsNullOrEmpty(oSTRTxt.s710_000) == false && (oSTRTxt.s710_000 != "0"))
                    {
                        foreach (string item in oSTRTxt.s711_000)
                        {
                            AddInList(clsResult._lsImprimir, item, 0);
                        }
                        AddInList(clsResult._lsImprimir, "", 0);
                        AddInList(clsResult._lsImprimir, "<gui></gui>", iSalto);
                    }

                    if (oSTRTxt.s000_000 == clsPIX_Matera.TEF_Funcoes.ADM.ToString()
                        || oSTRTxt.s000_000 == clsPIX_Matera.TEF_Funcoes.CNC.ToString()
                        || string.IsNullOrEmpty(oSTRTxt.s710_000)
                        || oSTRTxt.s710_000 == "0")
                    {
                        if (string.IsNullOrEmpty(oSTRTxt.s712_000) == false && (oSTRTxt.s712_000 != "0"))
                        {
                            foreach (string item in oSTRTxt.s713_000)
                            {
                                AddInList(clsResult._lsImprimir, item, 0);
                            }
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSalto);
                        }
                        else if ((string.IsNullOrEmpty(oSTRTxt.s028_000) == false) && (string.IsNullOrEmpty(oSTRTxt.s028_001) == false))
                        {
                            // 028-001 splits the shared 029-000 lines: with a value of 3 and 8
                            // lines, the first part takes indexes 0 to 2 and the second part,
                            // below, takes 3 to 7.
                            iMax = Auxiliares.Publicas.objAUX.IXROVELStrToInt(oSTRTxt.s028_001);
                            for (int i = 0; i <= iMax - 1; i++)
                            {
                                AddInList(clsResult._lsImprimir, oSTRTxt.s029_000[i], 0);
                            }
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSalto);
                        }
                        else if (oSTRTxt.s029_000 != null)
                        {
                            foreach (string item in oSTRTxt.s029_000)
                            {
                                AddInList(clsResult._lsImprimir, item, 0);
                            }
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSalto);
                        }
                    }
                }

                if (string.IsNullOrEmpty(oSTRTxt.s737_000)
                    || oSTRTxt.s737_000 == "2"
                    || oSTRTxt.s737_000 == "3")
                {
                    if (string.IsNullOrEmpty(oSTRTxt.s714_000) == false && (oSTRTxt.s714_000 != "0"))
                    {
                        foreach (string item in oSTRTxt.s715_000)
                        {
                            AddInList(clsResult._lsImprimir, item, 0);
                        }
                    }
                    else if ((string.IsNullOrEmpty(oSTRTxt.s028_000) == false) && (string.IsNullOrEmpty(oSTRTxt.s028_001) == false))
                    {
                        iMax = Auxiliares.Publicas.objAUX.IXROVELStrToInt(oSTRTxt.s028_001);
                        for (int i = iMax; i <= oSTRTxt.s029_000.Count() - 1; i++)
                        {
                            AddInList(clsResult._lsImprimir, oSTRTxt.s029_000[i], 0);
                        }
                    }
                    else if (oSTRTxt.s029_000 != null)
                    {
                        foreach (string item in oSTRTxt.s029_000)
                        {
                            AddInList(clsResult._lsImprimir, item, 0);
                        }
                    }
                }


                // The fallback repeats the 029-000 lines, with four empty lines and the marker
                // between the two copies only.
                if (clsResult._lsImprimir == null || clsResult._lsImprimir.Count <= 0)
                {
                    if (oSTRTxt.s029_000 != null)
                        for (int i = 1; i <= 2; i++)
                        {
                            foreach (string item in oSTRTxt.s029_000)
                            {
                                AddInList(clsResult._lsImprimir, item, 0);
                            }
                            if (i == 1) AddInList(clsResult._lsImprimir, "<gui></gui>", 4);
                        }
                }
            }
        }

        /// <summary>
        /// Builds the request text for one function in sLine and returns true when any line was
        /// produced. Each function copies its own instance fields into a new clsTxtArquivo; ADM,
        /// CNC, CRT, CNF and NCN are built here. Every request then gets the same stamp fields, and
        /// the non-null fields are written in property-name order. Functions with no case set
        /// 800010 and a message, and return false without touching sLine.
        /// </summary>
        private bool MontarString(TEF_Funcoes enumFNC, ref clsTxtArquivo oSTRReq)
        {
            bool bRetorno = false;
            string sVlrTmp, sCNPJ;
            try
            {
                _oAlert.Display("Aguarde (Montar String)");

                oSTRReq = new clsTxtArquivo();
                sVlrTmp = string.Empty;
                sCNPJ = String.Empty;
                switch (enumFNC)
                {
                    case clsPIX_Matera.TEF_Funcoes.ADM:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        break;

                    case clsPIX_Matera.TEF_Funcoes.CNC:
                        oSTRReq.s000_000 = enumFNC.ToString();
                        oSTRReq.s002_000 = this.s002_000;
                        oSTRReq.s003_000 = this.s003_000.Replace(",", "").Replace(".", "");
                        oSTRReq.s010_000 = this.s010_000;
                        oSTRReq.s012_000 = this.s012_000;
                        oSTRReq.s022_000 = this.s022_000;
                        oSTRReq.s023_000 = this.s023_000;
                        break;

                    case clsPIX_Matera.TEF_Funcoes.CRT:
                        // "qualid" is tested before "d-tef", so a network text containing both
                        // takes the "qualid" path. That path also asks the operator, with No as
                        // the default, and any answer but Yes drops back to the plain path.
                        if (this._DsRede.IndexOf("qualid", System.StringComparison.InvariantCultureIgnoreCase) != -1) sVlrTmp = "Q";
                        else if (this._DsRede.IndexOf("d-tef", System.StringComparison.InvariantCultureIgnoreCase) != -1) sVlrTmp = "D";
                        if (sVlrTmp == "Q" && MessageBox.Show("Cartão Qualidade ?", "Atenção",
                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes) sVlrTmp = "";

                        oSTRReq.s000_000 = enumFNC.ToString();
                        oSTRReq.s002_000 = this.s002_000;
                        // The "d-tef" path sends the amount with separators removed, but both
                        // paths go through the s003_000 setter, so FormatDec is applied to what is
                        // sent either way.
                        oSTRReq.s003_000 = (sVlrTmp == "D") ? s003_000.Replace(",", "").Replace(".", "") : this.s003_000;
                        oSTRReq.s004_000 = this.s004_000;
                        oSTRReq.s210_084 = this.s210_084;
                        // A confirmed "qualid" sale sends 701-000 = "01"; every other CRT sends
                        // 701-034 = "4" instead.
                        if (sVlrTmp == "Q")
                            oSTRReq.s701_000 = "01";
                        else
                            oSTRReq.s701_034 = "4";
                        break;

                    case clsPIX_Matera.TEF_Funcoes.CNF:
                    case clsPIX_Matera.TEF_Funcoes.NCN:
                        if (this._DsRede.IndexOf("d-tef", System.StringComparison.InvariantCultureIgnoreCase) != -1) sVlrTmp = "D";

                        oSTRReq.s000_000 = enumFNC.ToString();
                        // Fields left null are skipped when the text is written, but an empty
                        // string would still produce a "key = " line. This guard keeps an empty
                        // document number out, while the three fields below are sent whenever they
                        // are not null.
                        if (String.IsNullOrEmpty(this.s002_000) == false)
                        {
                            oSTRReq.s002_000 = this.s002_000;
                        }
                        oSTRReq.s010_000 = this.s010_000;
                        oSTRReq.s012_000 = this.s012_000;
                        oSTRReq.s027_000 = this.s027_000;
                        break;

                    default:
                        // With 000-000 left null, the block below is skipped and the method
                        // returns false with this status.
                        this._Resultado = "800010";
                        this._Mensagem = "Funcao TEF Nao Programado: " + enumFNC.ToString();
                        break;
                }

                if (string.IsNullOrEmpty(oSTRReq.s000_000) == false)
                {
                    Type type = oSTRReq.GetType();

                    // sCNPJ starts with a fixed value and is passed by ref to the ini read from
                    // online.ini in the working directory, so that value is what gets sent if the
                    // read leaves it unchanged.
                    sCNPJ = "11222333000181";
                    Auxiliares.Publicas.objINI.VarInis("Geral", "CNPJ SH", ref sCNPJ, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                    // Month, day, hour, minute and second as ten digits. This is the 001-000 value
                    // that LerRetorno matches, so two requests built within the same second share
                    // it.
                    oSTRReq.s001_000 = DateTime.Now.ToString("MMddHHmmss");
                    // Sends the company's NRO_CNPJ, trimmed, as item 1 and the ini value as item
                    // 2.
                    oSTRReq.s565_008 = "1=" + Auxiliares.Publicas.drEmpresa["NRO_CNPJ"].ToString().Trim() + ";2=" + sCNPJ.Trim();
                    oSTRReq.s999_999 = "0";

                    this.sLine = string.Empty;

                    PropertyInfo[] propertyInfos;
                    propertyInfos = type.GetProperties();

                    // Sorting by name puts the fields in ascending key order, from 000-000 first
                    // to 999-999 last, because every name is "s" followed by the digits.
                    Array.Sort(propertyInfos,
                            delegate (PropertyInfo propertyInfo1, PropertyInfo propertyInfo2)
                            { return propertyInfo1.Name.CompareTo(propertyInfo2.Name); });

                    foreach (PropertyInfo pro in propertyInfos)
                    {
                        sCNPJ = pro.Name;
                        // sCNPJ is reused here as scratch for the property name. Only 8-character
                        // names containing "_" count as fields, and "s002_000" becomes key
                        // "002-000" by swapping "_" for "-" and dropping the leading "s".
                        if (sCNPJ.Length == 8 && sCNPJ.IndexOf('_') != -1)
                        {
                            if (pro.GetValue(oSTRReq, null) != null)
                            {
                                sCNPJ = pro.Name.Replace("_", "-").Substring(1, 7);
                                this.sLine += sCNPJ + cstSeparaCampos + pro.GetValue(oSTRReq, null) + Environment.NewLine;
                            }
                        }
                    }
                    // Any written field makes this true; with 000-000 and the stamp fields always
                    // set, a request that reaches this point produces text.
                    bRetorno = string.IsNullOrEmpty(this.sLine) == false;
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
        /// One property per field key, named "s" plus the key with "-" changed to "_", so fields
        /// can be read and written by name through reflection. Keys that have no property are
        /// dropped when parsing. Keys 029, 711, 713 and 715 collect many lines into one list
        /// property each.
        /// </summary>
        private class clsTxtArquivo
        {
            public string s000_000 { get; set; }
            public string s001_000 { get; set; }
            public string s002_000 { get; set; }
            private string _s003_000;
            /// <summary>
            /// Every assignment, including those from PreencherEstrutura while parsing, passes
            /// through FormatDec with two decimals.
            /// </summary>
            public string s003_000
            {
                get { return this._s003_000; }
                set { this._s003_000 = Auxiliares.Publicas.objAUX.FormatDec(value, 2, true); }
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

        /// <summary>
        /// Parses one "key = value" line into oSTRTxt. Key "009-000" becomes property s009_000 and
        /// receives the value with trailing whitespace removed. Any line under 029, 711, 713 or
        /// 715, whatever its sub-index, is appended to the matching _000 list after one leading and
        /// one trailing quote are removed, so 029-004 = "TOTAL" adds TOTAL to s029_000. Errors are
        /// swallowed, so a bad line, such as one whose key is shorter than five characters, is
        /// simply skipped.
        /// </summary>
        private void PreencherEstrutura(ref clsTxtArquivo oSTRTxt, string sLinha)
        {
            try
            {
                PropertyInfo oProp;
                Type type = oSTRTxt.GetType();

                string sConteudo = Auxiliares.Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 2);

                // 009-000
                sLinha = Auxiliares.Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 1);
                sLinha = "s" + sLinha.Trim().Replace("-", "_");

                // An empty character array makes TrimEnd remove trailing whitespace.
                sConteudo = sConteudo.TrimEnd(new char[0]);
                string sTipoCampo = sLinha.Substring(0, 5);

                if (sTipoCampo == "s029_" ||
                    sTipoCampo == "s711_" ||
                    sTipoCampo == "s713_" ||
                    sTipoCampo == "s715_")
                {
                    if (string.IsNullOrEmpty(sConteudo.Trim()) == false)
                    {
                        if (sConteudo.Substring(0, 1) == "\"") sConteudo = sConteudo.Substring(1);
                        if (sConteudo.Substring(sConteudo.Length - 1, 1) == "\"")
                            sConteudo = sConteudo.Substring(0, sConteudo.Length - 1);
                    }
                    sLinha = sLinha.Substring(0, 5) + "000";
                    oProp = type.GetProperty(sLinha);
                    if (oProp != null)
                    {
                        IList oLst = (IList)oProp.GetValue(oSTRTxt, null);
                        // The list is created on first use and set back through reflection, so the
                        // first line of a block starts it.
                        if (oLst == null) oLst = new List<string>();
                        oLst.Add(sConteudo);
                        oProp.SetValue(oSTRTxt, oLst, null);
                    }
                }
                else
                {
                    // Unknown keys find no property and are ignored without error.
                    oProp = type.GetProperty(sLinha);
                    if (oProp != null) oProp.SetValue(oSTRTxt, sConteudo, null);
                }
            }
            catch (Exception)
            {
            }
        }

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

        /// <summary>
        /// Builds the registration body from the company row, with the name, the tax id from
        /// NRO_CNPJ, the phone, and "BRA" as the country. It sends the body as JSON, with null
        /// members left out, through the BancosCadastrar function using this instance's oCFG and
        /// HASH. HTTP 200 or 201 stores the API result and sets 000000; another code becomes the
        /// status text itself, such as "404". No response gives 800010, and exceptions are caught
        /// here with the "JSONCadastrarContas: " prefix.
        /// </summary>
        private bool JSONCadastrarContas(ref clsRetornoComprovante clsResult)
        {
            bool bRetorno = false;
            try
            {
                clsPOSTCadastrarContas.CadastrarContas oBody = new clsPOSTCadastrarContas.CadastrarContas();
                oBody.externalIdentifier = "{" + UUID + "}";
                oBody.client = new clsPOSTCadastrarContas.Client();
                oBody.client.taxIdentifier = new clsPOSTCadastrarContas.Taxidentifier();
                oBody.client.name = Auxiliares.Publicas.drEmpresa["DSC_RAZAO_SOCIAL"].ToString();
                oBody.client.taxIdentifier.taxId = Auxiliares.Publicas.drEmpresa["NRO_CNPJ"].ToString();
                oBody.client.taxIdentifier.country = "BRA";
                oBody.client.mobilePhone = new clsPOSTCadastrarContas.Mobilephone();
                oBody.client.mobilePhone.country = "BRA";
                oBody.client.mobilePhone.phoneNumber = Auxiliares.Publicas.drEmpresa["NRO_TELEFONE"].ToString();

                string sBody = clsJSON.ClassToJSONIgnoreNull(oBody);

                RetornoHTTP.Rootobject retorno;
                // oCFG here is the instance field, so it must already hold the settings;
                // GetConfiguracao fills it only when given this field.
                retorno = clsComunicarMatera.Comunicar(clsComunicarMatera.enumFuncoes.BancosCadastrar, oCFG, this.HASH, sBody);
                if (retorno != null)
                {
                    if (retorno.RetornoCodigo == 200 || retorno.RetornoCodigo == 201)
                    {
                        clsResult._oRetornoGeneric = retorno.APIRestResult;
                        bRetorno = true;
                        this._Resultado = "000000";
                    }
                    else
                    {
                        _Resultado = retorno.RetornoCodigo.ToString();
                        // The message is the returned text plus a newline, with the API result
                        // added only when it is non-null and does not render as empty.
                        _Mensagem = retorno.RetornoMensagem + "\n" + ((retorno.APIRestResult??"").ToString() == "" ? "" : retorno.APIRestResult);
                    }
                }
                else
                {
                    this._Resultado = "800010";
                    this._Mensagem = "Sem Resposta";
                }
            }
            catch (Exception ex)
            {
                this._Resultado = "990001";
                this._Mensagem = "JSONCadastrarContas: " + ex.Message;
            }

            return bRetorno;
        }
    }
}
