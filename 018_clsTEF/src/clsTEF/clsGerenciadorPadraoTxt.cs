/*
 * Drives a card-payment manager through files: a request is written as "key = value" lines to the
 * request folder, a .sts file in the response folder acknowledges it, and a file of the same name
 * in the response folder answers it. Executar chains MontarString (which fills the shared sLine),
 * CriarArquivo, EsperarArquivo and LerRetorno, stopping at the first step that fails. LerRetorno
 * parses the answer through PreencherEstrutura into a clsTxtArquivo, copies fields into a
 * clsRetornoComprovante, builds receipt lines with MontarComprovante and keeps the file as a
 * pending one when confirmation is needed. ExecutarPendente rereads such pending files later.
 * Status travels in the shared _Resultado and _Mensagem fields, which SetMensagem copies into the
 * result at the end of each public call.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.IO;
using System.Data;
using System.Reflection;
using Auxiliares;
using System.Resources;

namespace clsTEF
{
    namespace Class
    {
        public class clsGerenciadorPadraoTxt
        {
            /// <summary>
            /// Compared with the trimmed s009_000 value of a response; only this exact value marks
            /// a transaction as approved in LerRetorno.
            /// </summary>
            const string cstCdTefOk = "0";
            /// <summary>
            /// Separator between key and value in every line written or read; PreencherEstrutura
            /// splits on it, so keys and values must not contain it.
            /// </summary>
            const string cstSeparaCampos = " = ";
            /// <summary>
            /// Not used by the methods below; the escape-key abandonment shown to the operator is
            /// driven by the alert window.
            /// </summary>
            const string cstMsgAbandonado = "(AC) Abandonado Pelo Operador [ESC]";
            /// <summary>
            /// Shown when the operator raises the alert's bCTRL_ALT_F9 flag while a response is
            /// awaited or read.
            /// </summary>
            const string cstMsgAbandonadoEspecial = "(AC) Abandonado Pelo Operador [ESP]";
            /// <summary>
            /// Shown when the wait for the .sts acknowledgment or for the response file runs out of
            /// time.
            /// </summary>
            const string cstMsgTimeOut = "TEF não responde !";
            /// <summary>
            /// Shown when a response file exists but no line with the expected s001_000 id is read
            /// before the read timeout.
            /// </summary>
            const string cstTimeOutLerArquivo = "Nao Foi Possivel Ler Arquivo de Resposta !";

            /// <summary>
            /// Function names sent as the 000-000 value of a request and compared with the 000-000
            /// value of a response via ToString. MontarString builds requests only for ADM, CNC,
            /// CRT, ICI, CNF and NCN; any other member reaches its default branch and no request is
            /// produced.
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
            /// One property per key of the file format: the key "003-000" maps to s003_000 and
            /// back, both in MontarString (by reflection over property names) and in
            /// PreencherEstrutura. Keys with no matching property are dropped on read. The four
            /// List properties collect every line whose key starts with the same three digits, in
            /// file order; all other properties keep only the last value read for their key.
            /// </summary>
            class clsTxtArquivo
            {
                public string s000_000 { get; set; }
                public string s001_000 { get; set; }
                public string s002_000 { get; set; }
                public string s003_000 { get; set; }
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
                public string s099_000 { get; set; }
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
                public string s737_000 { get; set; }
                public string s740_000 { get; set; }
                public string s999_999 { get; set; }
            }

            /// <summary>
            /// Request text built by MontarString and written by CriarArquivo; MontarString must
            /// run first in the same call or a stale request from the previous call is sent.
            /// </summary>
            String sLine;
            /// <summary>
            /// Wait window shared by every polling loop; each loop sets its timeout and message,
            /// calls Start, and calls Stop in a finally block, so loops must not overlap.
            /// </summary>
            public wfrmAguarde.frmAguarde _oAlert;
            public IWin32Window _Me;
            public string _DsRede;
            /// <summary>
            /// Bare file name used both in the request folder and in the response folder;
            /// ExecutarPendente also derives pending names from it.
            /// </summary>
            public string _sFileTrn;
            public string _sPathReq;
            public string _sPathResp;
            /// <summary>
            /// Timeout handed to the alert while waiting for the response file; the .sts and read
            /// waits use their own fixed values.
            /// </summary>
            public int _iTimeOut;
            /// <summary>
            /// When true, LerRetorno sends a CNF right after a CRT that requires confirmation,
            /// without waiting for the caller.
            /// </summary>
            public bool _bCNFAutomatico;
            /// <summary>
            /// Raised from 0 to 1 by the first EsperarArquivo call; it changes nowhere else here,
            /// so it stays at most 1.
            /// </summary>
            private int _dNrTrn;

            /// <summary>
            /// Caller-supplied transaction data copied into requests by MontarString; LerRetorno
            /// also uses these values when the response lacks the field, and CNF_Automatico
            /// overwrites them from a stored transaction before confirming it.
            /// </summary>
            public string s002_000 { get; set; }

            private string _s003_000;
            /// <summary>
            /// The setter passes every value through FormatDec with 2 and true; readers strip
            /// commas and dots before sending or parsing, so only the digits matter downstream.
            /// </summary>
            public string s003_000
            {
                get { return _s003_000; }
                set { _s003_000 = Publicas.objAUX.FormatDec(value, 2, true); }
            }

            public string s004_000 { get; set; }
            public string s010_000 { get; set; }
            public string s012_000 { get; set; }
            public string s022_000 { get; set; }
            public string s023_000 { get; set; }
            public string s027_000 { get; set; }
            public string s210_084 { get; set; }

            /// <summary>
            /// Read-only view of the counter raised by EsperarArquivo.
            /// </summary>
            public int dNrTrn
            {
                get { return _dNrTrn; }
            }

            string _Mensagem;
            string _Resultado;
            /// <summary>
            /// Runs one request/response cycle. The &amp;&amp; chain means a failing step skips all
            /// later ones, and the first failure's _Resultado and _Mensagem stay in place. CNF and
            /// NCN are fire-and-forget: once the request is acknowledged by its .sts file, the call
            /// succeeds without reading a response. Errors from any step surface as exceptions and
            /// are turned into result 990001 with the message text.
            /// </summary>
            public Boolean Executar(TEF_Funcoes enumFNC, ref clsRetornoComprovante clsResult)
            {
                clsTxtArquivo oSTRReq;
                bool bRet = false;
                clsResult = new clsRetornoComprovante();
                // Default failure code; it survives if a step returns false without setting its
                // own code.
                _Resultado = "800010";
                _Mensagem = string.Empty;
                clsResult._CdTEFRet = "";
                clsResult._MsgTEFRet = "";
                try
                {
                    _oAlert.Display("Aguarde");

                    oSTRReq = null;

                    string sFTRN = Path.Combine(_sPathReq, _sFileTrn);
                    string sFTRF = Path.Combine(_sPathResp, _sFileTrn);

                    // Builds the request into sLine and returns the structure so its s001_000 id
                    // can be matched against the response.
                    bRet = MontarString(enumFNC, ref oSTRReq);

                    bRet = bRet && CriarArquivo(sFTRN);

                    if (enumFNC != TEF_Funcoes.CNF
                        && enumFNC != TEF_Funcoes.NCN)
                    {
                        bRet = bRet && EsperarArquivo(sFTRF);

                        // Passing the request id makes LerRetorno ignore any response file whose
                        // s001_000 differs, such as a leftover from an earlier request.
                        bRet = bRet && LerRetorno(sFTRF, oSTRReq.s001_000, ref clsResult);
                    }
                    else
                    {
                        if (bRet)
                        {
                            _Resultado = "000000";
                            _Mensagem = "";
                        }
                    }
                }
                catch (Exception Ex)
                {
                    bRet = false;
                    _Resultado = "990001";
                    _Mensagem = "Executar: " + Ex.Message;
                }
                finally
                {
                    // Runs on success, failure and exception alike, so the result always carries
                    // the last code and message.
                    clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
                }
                return bRet;
            }

            /// <summary>
            /// Scans the response folder for transactions left unconfirmed: the current file name
            /// first (i = 20), then "pend_19_&lt;name&gt;" down to "pend_00_&lt;name&gt;"; for
            /// example i = 3 gives "pend_03_" + _sFileTrn. Each found file is read in PENDENTE
            /// mode, which accepts any s001_000. Entries still requiring confirmation are added to
            /// lstPendentes; finished ones (code 800011) are deleted and the scan continues; any
            /// other outcome stops the scan. The returned object is the result of the last file
            /// read, or an empty one with code 000001 when no file exists.
            /// </summary>
            public clsRetornoComprovante ExecutarPendente(ref List<clsRetornoComprovante> lstPendentes)
            {
                clsRetornoComprovante clsResult = new clsRetornoComprovante();
                string sFTRF;
                List<string> lstTmp = null;
                _Resultado = "000001";
                _Mensagem = "";
                clsResult._CdTEFRet = "";
                clsResult._MsgTEFRet = "";
                try
                {
                    _oAlert.Display("Aguarde");

                    // Counting down checks the unsuffixed file first and then pending files from
                    // highest to lowest number.
                    for (int i = 20; i >= 0; i--)
                    {
                        if (i == 20)
                        {
                            sFTRF = _sFileTrn;
                        }
                        else
                        {
                            sFTRF = "pend_" + i.ToString().PadLeft(2, '0') + "_" + _sFileTrn;
                        }
                        sFTRF = Path.Combine(_sPathResp, sFTRF);

                        if (File.Exists(sFTRF))
                        {
                            // A fresh result and status per file, so fields from a previous file
                            // never leak into the next one.
                            clsResult = new clsRetornoComprovante();
                            _Resultado = "000001";
                            _Mensagem = "";
                            clsResult._CdTEFRet = "";
                            clsResult._MsgTEFRet = "";

                            LerRetorno(sFTRF, "PENDENTE", ref clsResult);
                            clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");

                            if (clsResult._Resultado == "000000")
                            {
                                // A transaction counts as finished when its file was marked with
                                // "000-000 = CNF" by AtualizarCNF: the appended line is read last
                                // and overwrites the original function name in s000_000.
                                clsResult._TrnFinalizado = clsResult._RequerConfirmacao && clsResult._Funcao == TEF_Funcoes.CNF.ToString();

                                if (clsResult._RequerConfirmacao)
                                {
                                    // The list is created on first use, so a caller may pass null
                                    // and receive a list only if at least one pending entry was
                                    // found.
                                    if(lstPendentes == null)
                                    {
                                        lstPendentes = new List<clsRetornoComprovante>();
                                    }
                                    // Stamps the entry with the current manager identity from
                                    // clsPublicas so the caller can tell which manager owns it.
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
                            else
                            {
                                // 800011 is set by LerRetorno in PENDENTE mode for a file that no
                                // longer needs confirmation; such files are removed and the scan
                                // goes on, resetting the code so the finished file does not become
                                // the overall result.
                                if (clsResult._Resultado == "800011")
                                {
                                    ApagarArquivo(sFTRF);
                                    _Resultado = "000001";
                                }
                                else
                                {
                                    // Any other failure ends the scan; files with lower numbers
                                    // are left for a later call.
                                    break;
                                }
                            }
                            // Clears the manager's return code and text so they do not show on the
                            // returned result.
                            clsResult._CdTEFRet = "";
                            clsResult._MsgTEFRet = "";
                        }
                    }
                }
                catch (Exception Ex)
                {
                    _Resultado = "990001";
                    _Mensagem = "Executar: " + Ex.Message;
                }
                finally
                {
                    if (lstTmp != null)
                    {
                        clsResult._lsMsg = lstTmp;
                    }

                    clsTEF.SetMensagem(ref clsResult, _Resultado, _Mensagem, "");
                }

                return clsResult;
            }

            /// <summary>
            /// Appends iSaltarLinhas empty lines and then the content, skipping empty content; with
            /// 0 it appends the content as given, even when empty. For example
            /// ("&lt;gui&gt;&lt;/gui&gt;", 4) adds four empty lines followed by
            /// "&lt;gui&gt;&lt;/gui&gt;".
            /// </summary>
            private void AddInList(List<string> lstStr, string sConteudo, int iSaltarLinhas)
            {
                if (lstStr == null)
                {
                    lstStr = new List<string>();
                }
                if (iSaltarLinhas > 0)
                {
                    for (int i = 1; i <= iSaltarLinhas; i++)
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
            /// Deletes a file, logging before and after; the after-log checks whether the file
            /// still exists to report whether the delete took effect. Null or empty paths are
            /// ignored and errors are logged, never thrown.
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
            /// Appends one "key = value" line to an existing response file. Because
            /// PreencherEstrutura lets the last occurrence of a key win, an appended line overrides
            /// the original value the next time the file is read.
            /// </summary>
            private void AtualizarCNF(string sFile, string sCampo, string sConteudo)
            {
                string sLine = string.Empty;
                sLine = sCampo + cstSeparaCampos + sConteudo + Environment.NewLine;
                File.AppendAllText(sFile, sLine);
            }

            /// <summary>
            /// Confirms a stored transaction by sending CNF with its document, acquirer, NSU and
            /// control code. Transactions not requiring confirmation are treated as already
            /// confirmed. On success the transaction is marked finished and its file gets "000-000
            /// = CNF", which ExecutarPendente later reads as finished. This overwrites the public
            /// request properties and, through Executar, the shared _Resultado and _Mensagem.
            /// </summary>
            private bool CNF_Automatico(ref clsRetornoComprovante clsTrn)
            {
                clsRetornoComprovante oResult = new clsRetornoComprovante();
                bool bRet = false;
                _Resultado = "800010";
                _Mensagem = string.Empty;
                oResult._CdTEFRet = "";
                oResult._MsgTEFRet = "";
                try
                {
                    _oAlert.Display("Aguarde");

                    if (clsTrn._RequerConfirmacao)
                    {
                        // These properties feed MontarString's CNF branch; they remain set after
                        // the call and will be used by later requests unless the caller resets
                        // them.
                        s002_000 = clsTrn._TEFDocumentoFiscal;
                        s010_000 = clsTrn._TEFRedeAdquirente;
                        s012_000 = clsTrn._NSU;
                        s027_000 = clsTrn._TEFCodigoControle;
                        // Executar replaces oResult through the ref parameter, so the check below
                        // reads the CNF outcome.
                        Executar(TEF_Funcoes.CNF, ref oResult);
                    }
                    else
                    {
                        oResult._Resultado = "000000";
                    }

                    if (oResult._Resultado == "000000")
                    {
                        clsTrn._TrnFinalizado = true;
                        AtualizarCNF(clsTrn._FileTrn, "000-000", Class.clsGerenciadorPadraoTxt.TEF_Funcoes.CNF.ToString());
                    }
                }
                catch (Exception Ex)
                {
                    _Resultado = "990001";
                    _Mensagem = "CNF_Automatico: " + Ex.Message;
                }
                finally
                {
                    // Computed in finally so the return value reflects oResult even when an
                    // exception was caught.
                    bRet = oResult._Resultado == "000000";
                    clsTEF.SetMensagem(ref oResult, _Resultado, _Mensagem, "");
                }

                return bRet;
            }

            /// <summary>
            /// Maps a card or administrator name to a fixed value by upper-case substring tests;
            /// null or empty input, or a name matching nothing, gives "". The first four tests are
            /// independent, so a later match overrides an earlier one, and the final else-if chain
            /// runs after them. For example "MASTER VISA" first matches MASTER and then VISA,
            /// returning the VISA value.
            /// </summary>
            private string CNPJCartao_Admin(string sNomeCrtAdm)
            {
                string strRetorno = "";
                if (!string.IsNullOrEmpty(sNomeCrtAdm))
                {
                    sNomeCrtAdm = sNomeCrtAdm.ToUpper();

                    if (sNomeCrtAdm.IndexOf("AMERIC") != -1 || sNomeCrtAdm.IndexOf("AMEX") != -1)
                    {
                        strRetorno = "60419645000195";
                    }
                    if (sNomeCrtAdm.IndexOf("MAESTRO") != -1 || sNomeCrtAdm.IndexOf("MASTER") != -1)
                    {
                        strRetorno = "00891937000102";
                    }
                    if (sNomeCrtAdm.IndexOf("SENF") != -1 || sNomeCrtAdm.IndexOf("PARAT") != -1)
                    {
                        strRetorno = "03877288000175";
                    }
                    if (sNomeCrtAdm.IndexOf("UNICAR") != -1 || sNomeCrtAdm.IndexOf("TRICARD") != -1)
                    {
                        strRetorno = "61071387000161";
                    }

                    // "ELO " and "ELO_" need a following character, so a name that is just "ELO"
                    // matches none of these tests and falls through the chain.
                    if (sNomeCrtAdm.IndexOf("VISA") != -1 || sNomeCrtAdm.IndexOf("ELO ") != -1 || sNomeCrtAdm.IndexOf("ELO_") != -1)
                    {
                        strRetorno = "01027058000191";
                    }
                    else if (sNomeCrtAdm.IndexOf("CABAL") != -1)
                    {
                        strRetorno = "03766873000106";
                    }
                    else if (sNomeCrtAdm.IndexOf("GOODC") != -1)
                    {
                        strRetorno = "08273364000238";
                    }
                    else if (sNomeCrtAdm.IndexOf("HIPER") != -1)
                    {
                        strRetorno = "03012230000169";
                    }
                    else if (sNomeCrtAdm.IndexOf("PERN") != -1)
                    {
                        strRetorno = "43180355000112";
                    }
                    else if (sNomeCrtAdm.IndexOf("PERSON") != -1)
                    {
                        strRetorno = "04376768000115";
                    }
                    else if (sNomeCrtAdm.IndexOf("QUALI") != -1)
                    {
                        strRetorno = "02576670000186";
                    }
                    else if (sNomeCrtAdm.IndexOf("RENN") != -1)
                    {
                        strRetorno = "90055609000150";
                    }
                    else if (sNomeCrtAdm.IndexOf("SODEX") != -1)
                    {
                        strRetorno = "69034668000156";
                    }
                    else if (sNomeCrtAdm.IndexOf("SOROC") != -1)
                    {
                        strRetorno = "60114865000100";
                    }
                    else if (sNomeCrtAdm.IndexOf("TELEN") != -1)
                    {
                        strRetorno = "41922550000145";
                    }
                    else if (sNomeCrtAdm.IndexOf("TICKET") != -1)
                    {
                        strRetorno = "47866934000174";
                    }
                }
                return strRetorno;
            }

            /// <summary>
            /// Classifies a transaction type by its tens: 10..19 gives "1", 20..29 gives "2",
            /// anything else gives "0". A null, empty or non-numeric value parses to 0 and also
            /// gives "0".
            /// </summary>
            string DebCred_Admin(string sTpTransacao)
            {
                string strRetorno = "0";
                if (!string.IsNullOrEmpty(sTpTransacao))
                {
                    int iTp = 0;
                    int.TryParse(sTpTransacao, out iTp);

                    if (iTp >= 10 && iTp <= 19)
                    {
                        strRetorno = "1";
                    }
                    else if (iTp >= 20 && iTp <= 29)
                    {
                        strRetorno = "2";
                    }
                }
                return strRetorno;
            }

            /// <summary>
            /// Builds "&lt;name&gt;-&lt;category&gt;", where the name is the card or administrator
            /// name, or the acquirer when that is empty, and the category comes from the type's
            /// tens. For example "VISA" with type "11" gives "VISA-CRÉDITO", type "85" gives
            /// "VISA-85", and a missing type gives "VISA-NAO DEFINIDO".
            /// </summary>
            private string Descricao_Admin(clsRetornoComprovante oDados)
            {
                string strRetorno = !string.IsNullOrEmpty(oDados._TEFNomeCartaoOuAdministradora) ? oDados._TEFNomeCartaoOuAdministradora : oDados._TEFRedeAdquirente;
                int iTipo = 0;
                if (string.IsNullOrEmpty(strRetorno))
                {
                    strRetorno = string.Empty;
                }
                strRetorno += "-";

                if (!string.IsNullOrEmpty(oDados._TEFTipoTransacao))
                {
                    // A non-numeric type leaves iTipo at 0, which lands in the "ADM" range.
                    int.TryParse(oDados._TEFTipoTransacao, out iTipo);

                    if (iTipo >= 0 && iTipo <= 9)
                    {
                        strRetorno += "ADM";
                    }
                    else if (iTipo >= 10 && iTipo <= 19)
                    {
                        strRetorno += "CRÉDITO";
                    }
                    else if (iTipo >= 20 && iTipo <= 29)
                    {
                        strRetorno += "DÉBITO";
                    }
                    else if (iTipo >= 30 && iTipo <= 39)
                    {
                        strRetorno += "OUT";
                    }
                    else if (iTipo >= 40 && iTipo <= 49)
                    {
                        strRetorno += "CDC";
                    }
                    else if (iTipo >= 50 && iTipo <= 59)
                    {
                        strRetorno += "CNV";
                    }
                    else if (iTipo >= 60 && iTipo <= 69)
                    {
                        strRetorno += "VOU";
                    }
                    else if (iTipo >= 70 && iTipo <= 79)
                    {
                        strRetorno += "CEC";
                    }
                    else
                    {
                        // Types outside 0..79 are shown as numbers padded to two digits, e.g. 5
                        // would not reach here but 85 gives "85".
                        strRetorno += iTipo.ToString().PadLeft(2, '0');
                    }
                }
                else
                {
                    strRetorno += "NAO DEFINIDO";
                }

                return strRetorno;
            }

            /// <summary>
            /// Writes the request built in sLine and waits for the manager's acknowledgment, a file
            /// named after the request with a .sts extension in the response folder. Old request
            /// and acknowledgment files are deleted first so a stale .sts cannot be taken as the
            /// answer to this request. If the acknowledgment does not arrive, or anything throws,
            /// the request file is deleted in finally so the manager does not pick it up later.
            /// </summary>
            private Boolean CriarArquivo(string sFile)
            {
                bool bRet = false;
                try
                {
                    _oAlert.Display("Aguarde (Criar Solicitacao)");

                    // For a request "intpos.001" this is "<response folder>\intpos.sts"; only the
                    // extension changes.
                    string sFSTS = Path.Combine(_sPathResp, Path.GetFileNameWithoutExtension(sFile) + ".sts");

                    ApagarArquivo(sFile);
                    ApagarArquivo(sFSTS);

                    File.WriteAllText(sFile, sLine);
                    clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "AC >> " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine + sLine);

                    // Fixed wait of 7 in the alert's timeout unit, independent of _iTimeOut.
                    bRet = EsperarSTS(sFSTS, 7);
                }
                catch (Exception ex)
                {
                    bRet = false;
                    throw new Exception("(AC) Erro Ao Criar Arquivos de Solicitacao" + Environment.NewLine + ex.Message);
                }
                finally
                {
                    if (!bRet)
                    {
                        ApagarArquivo(sFile);
                    }
                }
                return bRet;
            }

            /// <summary>
            /// Polls every 10 ms for the response file, pumping window messages so the alert stays
            /// responsive and can report the key combination or the timeout. Existence is enough to
            /// succeed; reading and matching the content is left to LerRetorno. On abandonment or
            /// timeout the message is shown for half a second and the result is 800010.
            /// </summary>
            private Boolean EsperarArquivo(string sFile)
            {
                bool bRet = false;
                try
                {
                    _oAlert.iTimeOut = _iTimeOut;
                    _oAlert.sMsgPadrao = "Aguardando Resposta do Gerenciador TEF";
                    _oAlert.sTpMsg = "2";
                    _oAlert.Start();

                    while (!bRet)
                    {
                        Application.DoEvents();

                        // The operator's key combination is checked before the timeout, so it wins
                        // when both are raised in the same pass.
                        if (_oAlert.bCTRL_ALT_F9)
                        {
                            _Mensagem = cstMsgAbandonadoEspecial;
                            break;
                        }
                        #region Timeout
                        if (_oAlert.bTimeOut)
                        {
                            _Mensagem = cstMsgTimeOut;
                            break;
                        }
                        #endregion
                        if (File.Exists(sFile))
                        {
                            bRet = true;
                        }
                        Thread.Sleep(10);
                    }
                    if (!bRet)
                    {
                        if (!string.IsNullOrEmpty(_Mensagem))
                        {
                            _Resultado = "800010";
                            _oAlert.Display(_Mensagem);
                            Thread.Sleep(500);
                        }
                    }

                    // Runs after every wait, successful or not, but only the first call changes
                    // the counter.
                    if (_dNrTrn == 0)
                    {
                        _dNrTrn++;
                    }
                }
                catch (Exception Ex)
                {
                    bRet = false;
                    throw new Exception("EsperarArquivo: " + Ex.Message);
                }
                finally
                {
                    _oAlert.Stop();
                }
                return bRet;
            }

            /// <summary>
            /// Polls every 10 ms for the .sts acknowledgment until it appears or the alert times
            /// out after iTimeOut. The acknowledgment is deleted in finally whether it was found or
            /// not, so the next request starts without a leftover .sts.
            /// </summary>
            private Boolean EsperarSTS(string sFile, int iTimeOut)
            {
                bool bRet = false;
                _oAlert.sMsgPadrao = "Aguardando STS";
                _oAlert.Display(_oAlert.sMsgPadrao);
                _oAlert.iTimeOut = iTimeOut;
                _oAlert.sTpMsg = "2";
                _oAlert.Start();

                try
                {
                    while (!bRet)
                    {
                        Application.DoEvents();

                        #region Timeout
                        if (_oAlert.bTimeOut)
                        {
                            _Resultado = "800010";
                            _Mensagem = cstMsgTimeOut;
                            _oAlert.Display(_Mensagem);
                            Thread.Sleep(500);
                            break;
                        }
                        #endregion
                        if (File.Exists(sFile))
                        {
                            bRet = true;
                        }
                        Thread.Sleep(10);
                    }
                }
                catch (Exception ex)
                {
                    bRet = false;
                    throw new Exception("EsperarSTS: " + ex.Message);
                }
                finally
                {
                    _oAlert.Stop();

                    ApagarArquivo(sFile);
                }
                return bRet;
            }

            /// <summary>
            /// Reads the response file until a line set with the expected s001_000 id is found, the
            /// read times out, or the operator abandons. A file whose id differs, or that has no id
            /// yet, is read again on the next pass, which also covers a file still being written.
            /// In PENDENTE mode any id is accepted. Exceptions inside are rethrown wrapped, so a
            /// caller sees "LerRetorno: LerRetorno-2: ..." for parse failures.
            /// </summary>
            private Boolean LerRetorno(string sFile, string s001_000, ref clsRetornoComprovante clsResult)
            {
                clsTxtArquivo oSTRTxt;
                bool bRet = false;

                try
                {
                    _oAlert.iTimeOut = 10; //ler o arquivo retornado pela requisicao no maximo em x segundos
                    _oAlert.sMsgPadrao = "Verificando Resposta do Gerenciador TEF";
                    _oAlert.sTpMsg = "0";
                    _oAlert.Start();

                    clsResult._CdTEFRet = "";
                    clsResult._MsgTEFRet = "";
                    while (true)
                    {
                        Application.DoEvents();

                        #region CTRL ALT F9
                        if (_oAlert.bCTRL_ALT_F9)
                        {
                            _Resultado = "800010";
                            _Mensagem = cstMsgAbandonadoEspecial;
                            _oAlert.Display(_Mensagem);
                            Thread.Sleep(500);
                            break;
                        }
                        #endregion
                        #region Timeout
                        if (_oAlert.bTimeOut)
                        {
                            _Resultado = "800010";
                            _Mensagem = cstTimeOutLerArquivo;
                            _oAlert.Display(_Mensagem);
                            Thread.Sleep(500);
                            break;
                        }
                        #endregion
                        if (File.Exists(sFile))
                        {
                            try
                            {
                                string[] lsArqTrn = null;
                                lsArqTrn = File.ReadAllLines(sFile);

                                oSTRTxt = new clsTxtArquivo();

                                string sTF = "TF << " + DateTime.Now.ToString("HH:mm:ss") + ": " + sFile + Environment.NewLine;
                                // Empty lines are skipped; every other line is logged and parsed
                                // in file order, so a key that appears twice keeps its last value.
                                foreach (string sLinha in lsArqTrn)
                                {
                                    if (!string.IsNullOrEmpty(sLinha))
                                    {
                                        sTF += sLinha + Environment.NewLine;
                                        PreencherEstrutura(ref oSTRTxt, sLinha);
                                    }
                                }
                                clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, sTF + Environment.NewLine);

                                if (!string.IsNullOrEmpty(oSTRTxt.s001_000))
                                {
                                    if (oSTRTxt.s001_000 == s001_000 || s001_000 == "PENDENTE")
                                    {
                                        // Collects caller-supplied values used in place of missing
                                        // response fields; they are appended to the file only when
                                        // the transaction must be confirmed.
                                        List<string> lsDados = new List<string>();
                                        double dVlr = 0;

                                        clsResult._Funcao = oSTRTxt.s000_000;
                                        if (!string.IsNullOrEmpty(oSTRTxt.s002_000))
                                        {
                                            clsResult._TEFDocumentoFiscal = oSTRTxt.s002_000;
                                        }
                                        else if (!string.IsNullOrEmpty(s002_000))
                                        {
                                            clsResult._TEFDocumentoFiscal = s002_000;
                                            lsDados.Add("002-000" + cstSeparaCampos + s002_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s003_000))
                                        {
                                            // Amounts arrive in cents or with separators; removing
                                            // commas and dots and dividing by 100 below turns
                                            // "12,50" or "1250" into 12.5. A value that does not
                                            // parse gives 0.
                                            oSTRTxt.s003_000 = oSTRTxt.s003_000.Replace(",", "").Replace(".", "");
                                            double.TryParse(oSTRTxt.s003_000, out dVlr);
                                        }
                                        else if (!string.IsNullOrEmpty(s003_000))
                                        {
                                            // The fallback keeps the stripped text, so the line
                                            // saved to the file is in the same digits-only form as
                                            // a response would carry.
                                            string sVlrFallback = s003_000.Replace(",", "").Replace(".", "");
                                            double.TryParse(sVlrFallback, out dVlr);
                                            lsDados.Add("003-000" + cstSeparaCampos + sVlrFallback); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        clsResult._dVlrTrn = (dVlr / 100);
                                        if (!string.IsNullOrEmpty(oSTRTxt.s009_000))
                                        {
                                            clsResult._CdTEFRet = oSTRTxt.s009_000;
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s010_000))
                                        {
                                            clsResult._TEFRedeAdquirente = oSTRTxt.s010_000;
                                        }
                                        else if (!string.IsNullOrEmpty(s010_000))
                                        {
                                            clsResult._TEFRedeAdquirente = s010_000;
                                            lsDados.Add("010-000" + cstSeparaCampos + s010_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s012_000))
                                        {
                                            clsResult._NSU = (oSTRTxt.s012_000);
                                        }
                                        else if (!string.IsNullOrEmpty(s012_000))
                                        {
                                            clsResult._NSU = (s012_000);
                                            lsDados.Add("012-000" + cstSeparaCampos + s012_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s022_000))
                                        {
                                            clsResult._TEFDataComprovante = (oSTRTxt.s022_000);
                                        }
                                        else if (!string.IsNullOrEmpty(s022_000))
                                        {
                                            clsResult._TEFDataComprovante = (s022_000);
                                            lsDados.Add("022-000" + cstSeparaCampos + s022_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s023_000))
                                        {
                                            clsResult._TEFHoraComprovante = (oSTRTxt.s023_000);
                                        }
                                        else if (!string.IsNullOrEmpty(s023_000))
                                        {
                                            clsResult._TEFHoraComprovante = (s023_000);
                                            lsDados.Add("023-000" + cstSeparaCampos + s023_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s027_000))
                                        {
                                            clsResult._TEFCodigoControle = (oSTRTxt.s027_000);
                                        }
                                        else if (!string.IsNullOrEmpty(s027_000))
                                        {
                                            clsResult._TEFCodigoControle = (s027_000);
                                            lsDados.Add("027-000" + cstSeparaCampos + s027_000); //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                        }
                                        if (!string.IsNullOrEmpty(oSTRTxt.s030_000))
                                        {
                                            clsResult._MsgTEFRet = oSTRTxt.s030_000;
                                        }

                                        //Tranzaccao OK
                                        if (clsResult._CdTEFRet.Trim() == cstCdTefOk)
                                        {
                                            bRet = true;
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
                                            // A missing installment count means a single
                                            // installment (1); a present but non-numeric one
                                            // parses to 0.
                                            if (!string.IsNullOrEmpty(oSTRTxt.s018_000))
                                            {
                                                dVlr = 0;
                                                double.TryParse(oSTRTxt.s018_000, out dVlr);
                                            }
                                            else
                                            {
                                                dVlr = 1;
                                            }
                                            clsResult._TEFQtdeParcelas = (int)dVlr;

                                            // Without a card or administrator name the acquirer is
                                            // used, which in turn drives the lookups below.
                                            if (!string.IsNullOrEmpty(oSTRTxt.s040_000))
                                            {
                                                clsResult._TEFNomeCartaoOuAdministradora = oSTRTxt.s040_000;
                                            }
                                            else
                                            {
                                                clsResult._TEFNomeCartaoOuAdministradora = clsResult._TEFRedeAdquirente;
                                            }
                                            if (!string.IsNullOrEmpty(oSTRTxt.s740_000))
                                            {
                                                clsResult._TEFNumeroCartao = oSTRTxt.s740_000;
                                            }

                                            // These three derived fields depend on the name and
                                            // type set above, so they must run after them.
                                            clsResult._TEFCNPJCartaoOuAdministradora = CNPJCartao_Admin(clsResult._TEFNomeCartaoOuAdministradora);
                                            clsResult._SistemaDescAdm = Descricao_Admin(clsResult);
                                            clsResult._SistemaDebCredAdm = DebCred_Admin(clsResult._TEFTipoTransacao);

                                            MontarComprovante(oSTRTxt, ref clsResult);

                                            // An explicit "2" demands confirmation; any other
                                            // present value means none. Without the field,
                                            // confirmation is required whenever receipt lines were
                                            // produced.
                                            if (!string.IsNullOrEmpty(oSTRTxt.s729_000))
                                            {
                                                clsResult._RequerConfirmacao = oSTRTxt.s729_000 == "2";
                                            }
                                            else
                                            {
                                                clsResult._RequerConfirmacao = clsResult._lsImprimir != null && clsResult._lsImprimir.Count() > 0;
                                            }
                                        }
                                        else
                                        {
                                            // A refusal never requires confirmation, so the branch
                                            // below cleans up its files.
                                            bRet = false;
                                            _Mensagem = "Retorno TEF";
                                            _Resultado = "000001";
                                            clsResult._RequerConfirmacao = false;
                                        }

                                        // Files not needing confirmation are removed: a refusal
                                        // through DeletarArquivosFimTransacao, an approval through
                                        // ApagarArquivo. In PENDENTE mode the result becomes
                                        // 800011 so ExecutarPendente deletes the file and moves
                                        // on.
                                        if (!clsResult._RequerConfirmacao)
                                        {
                                            if (!bRet)
                                            {
                                                clsPublicas.DeletarArquivosFimTransacao(sFile);
                                            }
                                            if (s001_000 == "PENDENTE")
                                            {
                                                bRet = false;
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
                                            //salvar no arquivo para poder recuperar em caso de reprint ou reversão
                                            if (lsDados != null && lsDados.Count > 0)
                                            {
                                                File.AppendAllLines(sFile, lsDados);
                                            }

                                            // Renaming turns the response into a pending file so
                                            // the next request can reuse the response name; sFile
                                            // is passed by ref and holds the new path afterwards.
                                            // Files read in PENDENTE mode already carry their
                                            // final name.
                                            if (s001_000 != "PENDENTE")
                                            {
                                                clsPublicas.RenomearParaPendente(ref sFile, clsResult._lsImprimir);
                                            }
                                            clsResult._FileTrn = sFile;

                                            // Only CRT answers are confirmed automatically; the
                                            // sale's code and message are saved and restored
                                            // because CNF_Automatico runs Executar, which rewrites
                                            // both.
                                            if (s001_000 != "PENDENTE" && _bCNFAutomatico)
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
                                        // Leaving the loop only after a matching id means
                                        // non-matching files are simply polled again.
                                        break;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                bRet = false;
                                throw new Exception("LerRetorno-2: " + ex.Message);
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    bRet = false;
                    throw new Exception("LerRetorno: " + e.Message);
                }
                finally
                {
                    _oAlert.Stop();
                    clsPublicas.CriaLog(clsPublicas._CdTef, clsPublicas._Terminal, "LerRetorno: " + (bRet ? "TRUE" : "FALSE") + Environment.NewLine);
                }
                return bRet;
            }

            /// <summary>
            /// Turns the receipt blocks of a response into print lines. The store copy block
            /// (s713_000) is added when s737_000 is "1" or "3" and s712_000 is not "0"; the
            /// customer block (s715_000) when s737_000 is "2" or "3" and s714_000 is not "0". Each
            /// block ends with four empty lines and "&lt;gui&gt;&lt;/gui&gt;". If no block was
            /// added, the s029_000 lines are printed twice, with the separator after the first copy
            /// only.
            /// </summary>
            private void MontarComprovante(clsTxtArquivo oSTRTxt, ref clsRetornoComprovante clsResult)
            {
                if (oSTRTxt != null)
                {
                    bool bImprimirNaLoja = false;

                    // s710_000 is forced to "0" here, so the first branch below needs a non-"0"
                    // value it never gets and the non-credit branch is the one evaluated.
                    oSTRTxt.s710_000 = "0";
                    oSTRTxt.s712_000 = oSTRTxt.s712_000 ?? "0";
                    oSTRTxt.s714_000 = oSTRTxt.s714_000 ?? "0";
                    // Missing control fields take defaults: "0" counts and a "*" layout, which
                    // matches neither the store nor the customer tests and so leads to the
                    // s029_000 fallback.
                    oSTRTxt.s737_000 = oSTRTxt.s737_000 ?? "*";
                    oSTRTxt.s028_000 = oSTRTxt.s028_000 ?? "0";

                    // Initial fallback decision; the else branches below recompute it without the
                    // "*" condition whenever a block was not printed.
                    bImprimirNaLoja = oSTRTxt.s737_000 == "*" &&
                                        oSTRTxt.s029_000 != null && oSTRTxt.s028_000 != "0";

                    int iSaltarLinhas = 4;
                    #region CUPOM REDUZIDO
                    if (oSTRTxt.s737_000 != "0")
                    {
                        if (oSTRTxt.s000_000 == TEF_Funcoes.CRT.ToString() && oSTRTxt.s710_000 != "0")
                        {
                            foreach (string sDados in oSTRTxt.s711_000)
                            {
                                AddInList(clsResult._lsImprimir, sDados, 0);
                            }
                            AddInList(clsResult._lsImprimir, "", 0);
                            AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinhas);
                        }
                        if (oSTRTxt.s710_000 == "0") // NÃO é cartão de Crédito
                        {
                            // Example: s737_000 "3" with s712_000 "1" and s714_000 "2" prints the
                            // store block here and the customer block below.
                            if ((oSTRTxt.s737_000 == "1" || oSTRTxt.s737_000 == "3") && oSTRTxt.s712_000 != "0")
                            {
                                foreach (string sDados in oSTRTxt.s713_000)
                                {
                                    AddInList(clsResult._lsImprimir, sDados, 0);
                                }
                                AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinhas);
                            }
                            else
                            {
                                bImprimirNaLoja = oSTRTxt.s029_000 != null && oSTRTxt.s028_000 != "0";
                            }
                        }
                    }
                    #endregion
                    #region CUPOM CLIENTE
                    // This test runs independently of the one above, so both blocks can be printed
                    // for the same response.
                    if ((oSTRTxt.s737_000 == "2" || oSTRTxt.s737_000 == "3") && oSTRTxt.s714_000 != "0")
                    {
                        foreach (string sDados in oSTRTxt.s715_000)
                        {
                            AddInList(clsResult._lsImprimir, sDados, 0);
                        }
                        AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinhas);
                    }
                    else
                    {
                        bImprimirNaLoja = oSTRTxt.s029_000 != null && oSTRTxt.s028_000 != "0";
                    }
                    #endregion

                    // The fallback only runs when nothing at all was added, so a response with
                    // either block never gets the s029_000 copies.
                    if ((clsResult._lsImprimir == null || clsResult._lsImprimir.Count == 0) && bImprimirNaLoja)
                    {
                        for (int i = 1; i <= 2; i++)
                        {
                            foreach (string sDados in oSTRTxt.s029_000)
                            {
                                AddInList(clsResult._lsImprimir, sDados, 0);
                            }
                            if (i == 1)
                            {
                                AddInList(clsResult._lsImprimir, "<gui></gui>", iSaltarLinhas);
                            }
                        }
                    }

                }
            }

            /// <summary>
            /// Fills a clsTxtArquivo for the chosen function from the public request properties and
            /// serialises every non-null property into sLine. CNC, CRT and ICI call Replace on
            /// s003_000, so the amount must be set before those calls. Functions without a case set
            /// result 800010 and leave s000_000 null, so nothing is built and false is returned.
            /// Every built request also gets an id, a pair of company numbers and a closing field.
            /// </summary>
            private Boolean MontarString(TEF_Funcoes enumFNC, ref clsTxtArquivo oSTRReq)
            {
                bool bRet = false;
                string sRedeID;
                string strCNPJSH;
                try
                {
                    _oAlert.Display("Aguarde (Montar String)");

                    oSTRReq = new clsTxtArquivo();
                    sRedeID = string.Empty;
                    strCNPJSH = string.Empty;

                    switch (enumFNC)
                    {
                        // ADM carries only the function name plus the common fields added below.
                        case TEF_Funcoes.ADM:
                            oSTRReq.s000_000 = enumFNC.ToString();
                            break;
                        case TEF_Funcoes.CNC:
                            oSTRReq.s000_000 = enumFNC.ToString();
                            oSTRReq.s002_000 = s002_000;
                            oSTRReq.s003_000 = s003_000.Replace(",", "").Replace(".", "");
                            oSTRReq.s010_000 = s010_000;
                            oSTRReq.s012_000 = s012_000;
                            oSTRReq.s022_000 = s022_000;
                            oSTRReq.s023_000 = s023_000;
                            break;
                        case TEF_Funcoes.CRT:
                        case TEF_Funcoes.ICI:
                            //verificar se é QUALIDADE
                            if (_DsRede.IndexOf("qualid", StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                sRedeID = "Q";
                            }
                            else if (_DsRede.IndexOf("d-tef", StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                sRedeID = "D";
                            }
                            else if (_DsRede.IndexOf("auttar", StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                sRedeID = "A";
                            }

                            if (sRedeID == "Q")
                            {
                                // The question defaults to No; answering anything but Yes drops
                                // the "Q" choice and the request goes out as the function that was
                                // asked for.
                                if (MessageBox.Show("Cartão Qualidade ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
                                {
                                    sRedeID = string.Empty;
                                }
                            }

                            // For "Q" the function is always sent as ICI, even when CRT was
                            // requested; otherwise the requested name is kept, so ICI requested on
                            // another network still goes out as ICI.
                            if (sRedeID == "Q")
                            {
                                oSTRReq.s000_000 = TEF_Funcoes.ICI.ToString();
                            }
                            else
                            {
                                oSTRReq.s000_000 = enumFNC.ToString();
                            }

                            oSTRReq.s002_000 = s002_000;
                            oSTRReq.s003_000 = s003_000.Replace(",", "").Replace(".", "");
                            oSTRReq.s004_000 = s004_000;
                            oSTRReq.s210_084 = s210_084;

                            // Exactly one of these two fields is set: s701_000 for the "Q" path,
                            // s701_034 for every other network.
                            if (sRedeID == "Q")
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
                            if (_DsRede.IndexOf("d-tef", StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                sRedeID = "D";
                            }
                            else if (_DsRede.IndexOf("auttar", StringComparison.InvariantCultureIgnoreCase) != -1)
                            {
                                sRedeID = "A";
                            }

                            oSTRReq.s000_000 = enumFNC.ToString();
                            // The document number is sent only when present; acquirer, NSU and
                            // control code are always copied, and a null one is simply left out of
                            // the file.
                            if (!string.IsNullOrEmpty(s002_000))
                            {
                                oSTRReq.s002_000 = s002_000;
                            }
                            oSTRReq.s010_000 = s010_000;
                            oSTRReq.s012_000 = s012_000;
                            oSTRReq.s027_000 = s027_000;
                            // Only the "auttar" network gets s099_000 = "1".
                            if(sRedeID == "A")
                            {
                                oSTRReq.s099_000 = "1";
                            }
                            break;
                        default:
                            _Resultado = "800010";
                            _Mensagem = "Funcao TEF Nao Programado: " + enumFNC.ToString();
                            break;
                    }

                    if (!string.IsNullOrEmpty(oSTRReq.s000_000))
                    {
                        Type myType = oSTRReq.GetType();

                        // Default passed by ref to VarInis, which reads the "CNPJ SH" key of
                        // section "Geral" in online.ini in the current directory; the value is
                        // written into s565_008 below.
                        strCNPJSH = "11222333000181";
                        Publicas.objINI.VarInis("Geral", "CNPJ SH", ref strCNPJSH, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R");

                        // The id is ten digits of month, day, hour, minute and second; LerRetorno
                        // matches responses against it, so two requests within the same second
                        // share an id.
                        oSTRReq.s001_000 = DateTime.Now.ToString("MMddHHmmss");
                        oSTRReq.s565_008 = "1=" + Publicas.drEmpresa["NRO_CNPJ"].ToString().Trim() + ";2=" + strCNPJSH.Trim();

                        // "FIM" is sent only for networks whose name contains "convcar"; all
                        // others get "0".
                        oSTRReq.s999_999 = _DsRede.IndexOf("convcar", StringComparison.InvariantCultureIgnoreCase) != -1 ? "FIM"
                                                    :  "0";

                        sLine = String.Empty;
                        PropertyInfo[] prpInfo = myType.GetProperties();

                        // Sorting by name orders the fields by key because every name is
                        // zero-padded, e.g. s001_000 before s003_000 before s999_999.
                        Array.Sort(prpInfo, new Comparison<PropertyInfo>(
                            (PropertyInfo propertyInfo1, PropertyInfo propertyInfo2) =>
                            { return propertyInfo1.Name.CompareTo(propertyInfo2.Name); }));

                        foreach (PropertyInfo prplInfo in prpInfo)
                        {
                            // strCNPJSH is reused here as a scratch variable for the property
                            // name; its earlier value is already stored in s565_008.
                            strCNPJSH = prplInfo.Name;
                            if (strCNPJSH.Length == 8 && strCNPJSH.IndexOf('_') != -1)
                            {
                                if (prplInfo.GetValue(oSTRReq, null) != null)
                                {
                                    // Turns a property name into its key, e.g. "s003_000" becomes
                                    // "003-000", giving a line such as "003-000 = 1250".
                                    strCNPJSH = prplInfo.Name.Replace("_", "-").Substring(1, 7);
                                    sLine = sLine + strCNPJSH + cstSeparaCampos + prplInfo.GetValue(oSTRReq, null) + Environment.NewLine;
                                }
                            }
                        }
                        // s001_000, s565_008 and s999_999 are always set above, so any recognised
                        // function yields a non-empty request.
                        bRet = !string.IsNullOrEmpty(sLine);
                    }
                }
                catch (Exception ex)
                {
                    bRet = false;
                    throw new Exception("MontarString: " + ex.Message);
                }

                return bRet;
            }

            /// <summary>
            /// Parses one "key = value" line into the structure: "029-002 = \"TEXT\"" appends TEXT
            /// to s029_000, while "010-000 = X" sets s010_000 to X. For the list prefixes 029, 711,
            /// 713 and 715, one surrounding double quote is stripped from each end and every
            /// sub-key lands in the same list. Keys without a matching property are ignored, and
            /// any exception drops the line silently, e.g. a key shorter than five characters or a
            /// value that is a lone quote.
            /// </summary>
            private void PreencherEstrutura(ref clsTxtArquivo oSTRTxt, string sLinha)
            {
                try
                {
                    PropertyInfo pInf;

                    Type myType = oSTRTxt.GetType();

                    // Takes the parts after and before the separator as returned by RetString; the
                    // key is then trimmed and its dash turned into an underscore to form the
                    // property name.
                    string sValor = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 2);
                    sLinha = Publicas.objSTR.RetString(sLinha, cstSeparaCampos, 1);
                    sLinha = "s" + sLinha.Trim().Replace("-", "_");
                    // An empty trim-character array trims trailing white space, so leading spaces
                    // inside receipt text are kept.
                    sValor = sValor.TrimEnd(new char[0]);

                    string sPre = sLinha.Substring(0, 5);
                    if (sPre == "s029_" || sPre == "s711_" || sPre == "s713_" || sPre == "s715_")
                    {
                        if (!string.IsNullOrEmpty(sValor.Trim()))
                        {
                            if (sValor.Substring(0, 1) == "\"")
                            {
                                sValor = sValor.Substring(1);
                            }
                            if (sValor.Substring(sValor.Length - 1, 1) == "\"")
                            {
                                sValor = sValor.Substring(0, sValor.Length - 1);
                            }
                        }
                        // All sub-keys share the "_000" property, so list order follows file
                        // order, not the sub-key numbers.
                        sLinha = sLinha.Substring(0, 5) + "000";
                        pInf = myType.GetProperty(sLinha);

                        if (pInf != null)
                        {
                            IList propValue = (IList)pInf.GetValue(oSTRTxt, null);
                            // The list is created on the first line of its kind and stored back,
                            // so later lines append to the same list.
                            if (propValue == null)
                            {
                                propValue = new List<string>();
                            }
                            propValue.Add(sValor);
                            pInf.SetValue(oSTRTxt, propValue, null);
                        }
                    }
                    else
                    {
                        pInf = myType.GetProperty(sLinha);

                        if (pInf != null)
                        {
                            // Overwrites any earlier value, which is why a key appended later to a
                            // file (as AtualizarCNF does) wins on the next read.
                            pInf.SetValue(oSTRTxt, sValor, null);
                        }
                    }
                }
                catch (Exception)
                { }
            }

            /// <summary>
            /// Always returns true; the catch block can only be reached if the assignment itself
            /// throws.
            /// </summary>
            private Boolean VerPendente()
            {
                bool bRet = false;
                try
                {
                    bRet = true;
                }
                catch (Exception ex)
                {
                    bRet = false;
                    throw new Exception("VerPendente: " + ex.Message);
                }
                return bRet;
            }
        }
    }
}
