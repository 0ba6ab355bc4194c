/*
 * Shared helpers and the shared status store for the printer integration classes. Results travel
 * through the static clsRetorno: AtualizarRetorno writes a code and a message that any caller can
 * read back, so every instance sees one last result. The eTAGTXT enum doubles as a tag vocabulary.
 * eTAGTXTToStr, TakeOffTag and TakeOffAndGetBetweenTag turn a member name such as TAGi_qrcode into
 * markers like <qrcode> and </qrcode> by dropping its five-character prefix. InBetween is the text
 * scanner the tag helpers build on; it passes a search position through a ref parameter that each
 * call moves, or sets to -1 on a miss.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace clsSATImprime.Classes
{
    public class clsPublicas
    {
        #region CONSTANTES INTERNAS

        /// <summary>
        /// Result codes are strings because they are stored in clsRetorno.Codigo; "-1" and "1"
        /// match what clsDaruma writes when a call starts and when it succeeds.
        /// </summary>
        public const string cstCdOk = "1";
        public const string cstCdInicioFuncao = "-1";

        /// <summary>
        /// cstCdCaseError and cstCdImpDsv hold the same values that clsDaruma writes literally for
        /// an unsupported printer model.
        /// </summary>
        public const string cstCdCaseError = "-500005";
        public const string cstCdException = "999999";
        public const string cstCdGenErr = "888888";
        public const string cstCdImpDsv = "Impressora: Em Desenvolvimento";

        /// <summary>
        /// In messages that hold %1, AtualizarRetorno splices the detail text in.
        /// </summary>
        public const string cstMsgCarregarDLL = "Erro ao Carregar DLL. Verifique [%1]";
        public const string cstMsgCarregarMetodo = "Metodo Nao Localizado. Verifique [%1]";
        public const string cstMsgDadosparaImpressaoInvalidos = "Dados para Impressao Invalidos";
        public const string cstMsgErroCanalComunicacao = "Erro no Canal de Comunicacao Com a Impressora";
        public const string cstMsgErroRetornadoPelaImpressora = "Erro Retornado Pela Impressora";
        public const string cstMsgModeloDLL = "Modelo DLL Nao Definido";
        public const string cstMsgMetodo = "Metodo Nao Definido";
        public const string cstMsgOkRetornoImpressora = "Comando Executado com Sucesso";

        #endregion        

        #region ENUMERADORES PUBLICOS

        /// <summary>
        /// eFabricantes
        /// </summary>
        public enum eFabricantes
        {
            Nenhum,
            Bematech,
            Epson 
        }

        /// <summary>
        /// eQualFuncao
        /// </summary>
        public enum eQualFuncao
        {
            Nenhum,
            AcionarGaveta,
            DanfeNFCe,
            DanfeSAT,
            GravarDadosImpressora,
            StatusGaveta,
            TextoLivre
        }

        /// <summary>
        /// eTipoImpressora
        /// </summary>
        public enum eTipoImpressora
        {
            Nenhum,
            BemaMP2500TH,
            BemaMP4200TH,
            BemaMP100STH,
            CISPR3000,
            DarumaDR700,
            DarumaDT35,            
            ElginI7,
            ElginI9,
            EpsonTMT20,            
            PrintiD,            
            SwedaSI300
        }

        public enum eTamanho
        {
            t5_5,
            t8,
        }

        public enum eTAGTXT
        {
            /// <summary>
            /// Each tag is a TAGi_/TAGf_ pair. The character at index 3 picks an opening or closing
            /// marker, and the text after index 5 is the tag name, so renaming a member changes the
            /// markup it matches.
            /// </summary>
            TAGi_ajustar,
            TAGf_ajustar,
            TAGi_code128,
            TAGf_code128,
            TAGi_qrcode,
            TAGf_qrcode,
            TAGi_replicate,
            TAGf_replicate,
            TAGi_l,
            TAGf_l,
            TAGi_c,
            TAGf_c,
            TAGi_n,
            TAGf_n,
            TAGi_fe,
            TAGf_fe,
            TAGi_b,
            TAGf_b,
            TAGi_i,
            TAGf_i,
            TAGi_s,
            TAGf_s,
            TAGi_e,
            TAGf_e,
            TAGi_ad,
            TAGf_ad,
            TAGi_ae,
            TAGf_ae,
            TAGi_ce,
            TAGf_ce,
            TAGi_gui,
            TAGf_gui
        }

        public enum eUFIBGe
        {           
            AC = 12,
            AL = 27,
            AM = 13,
            AP = 16,
            BA = 29,
            CE = 23,
            DF = 53,
            ES = 32,
            GO = 52,
            MA = 21,
            MG = 31,
            MS = 50,
            MT = 51,
            PA = 15,
            PB = 25,
            PE = 26,
            PI = 22,
            PR = 41,
            RJ = 33,
            RN = 24,
            RO = 11,
            RR = 14,
            RS = 43,
            SC = 42,
            SE = 28,
            SP = 35,
            TO = 17
        }

        #endregion

        #region METODOS PUBLICOS

        /// <summary>
        /// Construtor: Limpa o retorno.
        /// </summary>
        public clsPublicas()
        {
            // Clears the shared static result, so creating any instance wipes what another caller
            // reported.
            clsRetorno.Codigo = string.Empty;
            clsRetorno.Mensagem = string.Empty;
        }        

        /// <summary>
        /// AtualizarRetorno
        /// </summary>
        /// <param name="sCodigo"></param>
        /// <param name="sMensagem"></param>
        public static void AtualizarRetorno(string sCodigo, string sMensagem, string sMsgAux = "")
        {
            // %1 is replaced only when extra text is given; for example, cstMsgCarregarDLL with
            // "x.dll" becomes "Erro ao Carregar DLL. Verifique [x.dll]". With no extra text the
            // message is stored with %1 still in it.
            if (!string.IsNullOrEmpty(sMsgAux))
            {
                sMensagem = sMensagem.Replace("%1", sMsgAux);
            }
            
            clsRetorno.Codigo = sCodigo;
            clsRetorno.Mensagem = sMensagem;
        }

        /// <summary>
        /// AtualizarRetAC
        /// </summary>
        /// <param name="sMensagem"></param>
        public static void AtualizarRetAC(string sMensagem)
        {
            // Grows the shared array by one slot per call and puts the message in the last slot. A
            // null array becomes length 1, so two calls starting from null give ["a", "b"].
            int iTam = 1;

            if (clsRetorno.asRetAC != null)
            {
                iTam = clsRetorno.asRetAC.Length + 1;
            }

            Array.Resize(ref clsRetorno.asRetAC, iTam);
            clsRetorno.asRetAC[clsRetorno.asRetAC.Length - 1] = sMensagem;
        }

        /// <summary>
        /// ContemTAG
        /// </summary>
        /// <param name="sString"></param>
        /// <param name="eTAG"></param>
        /// <returns></returns>
        public static bool ContemTAG(string sString, eTAGTXT eTAG)
        {
            string result2 = eTAGTXTToStr(eTAG);

            // This is a plain substring test on the built marker, so a closing tag is found
            // anywhere, not only after its opening tag; a null sString throws.
            return sString.IndexOf(result2, 0) >= 0;
        }

        /// <summary>
        /// TAG Monta
        /// </summary>
        /// <param name="eTAG"></param>
        /// <returns></returns>
        public static string eTAGTXTToStr(eTAGTXT eTAG)
        {
            string result = string.Empty;

            try
            {
                // Padding to 255 keeps Substring(5, 250) in range for short names. Trace:
                // TAGi_code128 has 'i' at index 3, gives "<code128" plus padding, and trimming and
                // appending ">" gives "<code128>"; TAGf_qrcode gives "</qrcode>".
                result = eTAG.ToString().PadRight(255);

                if (result.Substring(3, 1) == "i")
                {
                    result = "<" + result.Substring(5, 250);
                }
                else
                {
                    result = "</" + result.Substring(5, 250); ;
                }

                result = result.Trim() + ">";
            }
            catch (Exception)
            {
                result = string.Empty;
            }

            return result;
        }

        /// <summary>
        /// ExactTag
        /// </summary>
        /// <param name="StrSource"></param>
        /// <param name="Tag"></param>
        /// <param name="Starting"></param>
        /// <returns></returns>
        public static bool ExactTag(string StrSource, string Tag, ref int Starting)
        {
            string result = "";
            string HLD = "";
            // Reads the text from "<Tag" up to the next ">", beginning at Starting, which
            // InBetween moves to the match position.
            result = InBetween(StrSource, "<" + Tag.Replace(">", "").Replace("<", ""), ">", ref Starting);
            // The tag counts only when its name is followed by a space or by ">". For "<ce>" and
            // Tag "c" the pieces join to "ce" and the test fails; for "<c a=1>" the scan returns "
            // a=1", which splits to "c" and passes.
            string[] sSplit = ((Tag.Replace("<", "").Replace(">", "") + result).Split(' '));
            HLD = sSplit[0];;
            if (HLD == Tag.Replace("<", "").Replace(">", ""))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// GetBetweenFromStrTag
        /// </summary>
        /// <param name="StrSource"></param>
        /// <param name="Tag"></param>
        /// <param name="Starting"></param>
        /// <returns></returns>
        public static string GetBetweenFromStrTag(string StrSource, string Tag, ref int Starting)
        {
            string result = "";
            bool FindArray = true;
            string StrEnd = "</" + Tag.Replace("<", "").Replace(">", "") + ">";

            // Each miss resumes one character past the last match, because InBetween sets Starting
            // to where it matched. The loop ends when ExactTag returns true or Starting becomes -1.
            while (FindArray == true)
            {
                if (ExactTag(StrSource, Tag, ref Starting))
                {
                    FindArray = false;
                    result = InBetween(StrSource, "<" + Tag.Replace(">", "").Replace("<", ""), ">", ref Starting);
                }
                else if (Starting < 0)
                {
                    FindArray = false;
                }
                else
                {
                    Starting = Starting + 1;
                }
            }

            // Rebuilds the full opening tag with the attributes found, for example "<c a=1>", so
            // the final search starts after exactly that tag; a Tag that already carries "<" keeps
            // it.
            if (Tag.IndexOf("<") == -1)
            {
                result = "<" + Tag.Replace(">", "") + result + ">";
            }
            else
            {
                result = Tag.Replace(">", "") + result + ">";
            }

            // Returns the text up to the next closing tag, for example "hi" for "<c a=1>hi</c>";
            // nested tags with the same name end at the first closing marker.
            return InBetween(StrSource, result, StrEnd, ref Starting);
        }

        /// <summary>
        /// InBetween
        /// </summary>
        /// <param name="StrSource"></param>
        /// <param name="StrStart"></param>
        /// <param name="StrEnd"></param>
        /// <param name="Starting"></param>
        /// <returns></returns>
        public static string InBetween(string StrSource, string StrStart, string StrEnd, ref int Starting)
        {
            // A negative position marks an earlier miss and short-circuits every later call in a
            // search chain.
            if (Starting < 0)
            {
                Starting = -1;
                return "";
            }
            // A Starting value beyond the string length makes IndexOf throw.
            int IniPos = StrSource.IndexOf(StrStart, Starting);
            if (IniPos > -1)
            {
                StrSource = StrSource.Substring(IniPos + StrStart.Length);
            }
            // When the start marker is missing, the end marker is searched in the whole source, so
            // the text before it is returned and Starting becomes -1.
            int EndPos = StrSource.IndexOf(StrEnd);
            if (EndPos > -1)
            {
                StrSource = StrSource.Remove(EndPos, (StrSource.Length - EndPos));
            }

            // The result is empty only when both markers are missing; a start found with no end
            // returns everything after the start.
            if (IniPos < 0 && EndPos < 0)
            {
                Starting = -1;
                return "";
            }
            else
            {
                // Starting becomes the match position, not the position after it, so a repeated
                // call finds the same start unless the caller adds one.
                Starting = IniPos;
                return StrSource;
            }
        }

        public static string PadCenter(string Str, int iTam, char cChar = ' ')
        {
            //0123456789   TAM 10
            //   11111     TAM 05, LENOBJ 11

            int HLD = ((iTam - Str.Length) / 2) + Str.Length;

            // The left side gets the smaller half of the padding. For "abc" and 10, HLD = 7 / 2 +
            // 3 = 6, giving three spaces, "abc" and four spaces. A string longer than iTam comes
            // back unchanged, because both pad widths are shorter than it.
            return Str.PadLeft(HLD, cChar).PadRight(iTam, cChar);
        }

        public static string RemoverAcentos(string sInput)
        {
            if (!string.IsNullOrEmpty(sInput))
            {
                byte[] bytes = Encoding.GetEncoding("iso-8859-8").GetBytes(sInput);
                sInput = Encoding.UTF8.GetString(bytes);
            }

            return sInput;

        }

        /// <summary>
        /// RemoverTodasTags
        /// </summary>
        /// <param name="StrSource"></param>
        /// <returns></returns>
        public static string RemoverTodasTags(string StrSource)
        {
            // Both members of each TAGi/TAGf pair produce the same markers, so each pair is
            // stripped on its first member and the second member changes nothing; the text between
            // the markers is kept.
            eTAGTXT[] eTag = (eTAGTXT[])Enum.GetValues(typeof(eTAGTXT));
            if (eTag != null)
            {
                for (int iLoop = 0; iLoop < eTag.Length; iLoop++)
                {
                    TakeOffTag(ref StrSource, (eTAGTXT)eTag[iLoop]);
                }
            }

            return StrSource;
        }

        public eTipoImpressora StrToEnumTipoImpressora(string sString)
        {
            try
            {
                // Matching ignores case, and any string Enum.Parse rejects, null included, falls
                // back to Nenhum.
                eTipoImpressora result = (eTipoImpressora)Enum.Parse(typeof(eTipoImpressora), sString, true);
                return result;
            }
            catch (Exception)
            {
                return eTipoImpressora.Nenhum;
            }
        }

        public eTamanho StrToEnumTamanho(string sString)
        {
            try
            {
                sString = sString.Trim();
                // A bare size gets the "t" prefix, so "8" becomes "t8" and "5_5" becomes "t5_5".
                // An empty or null input throws here and ends on the t8 default, as does any text
                // that will not parse.
                if (sString.Substring(0, 1) != "t")
                {
                    sString = "t" + sString;
                } 
                
                eTamanho result = (eTamanho)Enum.Parse(typeof(eTamanho), sString, true);
                return result;
            }
            catch (Exception)
            {
                return eTamanho.t8;
            }
        }

        public static string TakeOffAndGetBetweenTag(ref string StrSource, eTAGTXT eTAG)
        {
            //FAZ TRIM ANTES DE usar esta função
            string out1 = string.Empty;
            string TagFim = string.Empty;
            string TagIni = string.Empty; ;
            int Starting = 0;

            // The marker is built from the name after the five-character prefix, so the TAGi_ and
            // TAGf_ members give the same pair, for example "<qrcode>" and "</qrcode>".
            TagIni = eTAG.ToString().PadRight(255);
            TagIni = TagIni.Substring(5, 250).Trim() + ">";
            TagFim = "</" + TagIni;
            TagIni = "<" + TagIni;

            // Takes the content between the first opening marker and the next closing one. It then
            // removes every occurrence of that exact marker, content and marker sequence from the
            // source and returns the content.
            out1 = InBetween(StrSource, TagIni, TagFim, ref Starting);
            StrSource = StrSource.Replace((TagIni + out1 + TagFim), string.Empty);

            return out1;
        }

        /// <summary>
        /// Removes every opening and closing marker for the tag but leaves the enclosed text in
        /// place.
        /// </summary>
        public static string TakeOffTag(ref string StrSource, eTAGTXT eTAG)
        {
            string out1 = string.Empty;
            string Tag = string.Empty;
            string TagFim = string.Empty;
            Tag = eTAG.ToString().PadRight(255);
            Tag = Tag.Substring(5, 250).Trim() + ">";
            TagFim = "</" + Tag;
            Tag = "<" + Tag;

            StrSource = StrSource.Replace(Tag, string.Empty).Replace(TagFim, string.Empty);

            return out1;
        }
        #endregion
    }
    /// <summary>
    /// Passagem de Parametros para Pagina
    /// </summary>
    public static class clsRetorno
    {
        #region PROPERTIES PUBLICAS
        /// <summary>
        /// Shared static result. Codigo and Mensagem hold the last outcome written by any caller,
        /// and asRetAC collects the messages appended by AtualizarRetAC; the clsPublicas
        /// constructor clears Codigo and Mensagem but not asRetAC.
        /// </summary>
        public static string[] asRetAC;
        public static string Codigo
        {
            get;
            set;
        }
        public static string Mensagem
        {
            get;
            set;
        }
        #endregion
    }
}
