/*
 * Answers two kinds of request from a point-of-sale caller: a state-specific text, and a yes/no
 * check of whether an identifier is on fixed lists chosen by state and by an optional second
 * field. Both public entry points first copy their arguments into the instance properties. They
 * then clear the two message fields, reject a missing function and send the request to a private
 * handler that reads only those properties. The result is the return value, while errors and
 * notices stay in Mensagem and MensagemObrigatoria for the caller to read afterwards. Every call
 * overwrites this shared state, so the messages read after a call belong only to that call.
 */
using System;

namespace PosFiscal
{
    /// <summary>
    /// Selects which handler a call runs. The default value fncNenhum is always turned away by
    /// ValidarDados.
    /// </summary>
    public enum eFuncao
    {
        /// <summary>
        /// Set by the constructor and used as the default optional argument. A call made with it
        /// fails validation and leaves cstMsgFuncao in Mensagem.
        /// </summary>
        fncNenhum,
        /// <summary>
        /// Only Executar dispatches this value, and it returns the text from DFeMensagem.
        /// GetRetorno passes validation with it but returns false.
        /// </summary>
        fncDFeMensagem,
        /// <summary>
        /// Only GetRetorno dispatches this value, to SATHomologacao. Executar passes validation
        /// with it but returns a boxed false.
        /// </summary>
        fncSATHomologacao
    }

    /// <summary>
    /// Keeps no static state. Each instance holds only the last request it was given and the
    /// messages that request produced.
    /// </summary>
    public class PosFiscalClient
    {
        /// <summary>
        /// Splits Parametros into fields. Field 0 is the identifier that SATHomologacao looks up
        /// and field 1 selects which lists apply, so "0022|1" gives the identifier "0022" and the
        /// selector "1".
        /// </summary>
        private const char cstSepCampos = '|';
        private const char cstSepDados = ';';
        private const char cstSepInfo = '=';
        /// <summary>
        /// Written to Mensagem by ValidarDados when Funcao is fncNenhum.
        /// </summary>
        private const string cstMsgFuncao = "Função Não Localizada";
        /// <summary>
        /// Written to Mensagem by SATHomologacao when the first field of Parametros is empty, for
        /// example with Parametros "" or "|20".
        /// </summary>
        private const string cstMsgContrato = "Nr. do Contrato do Cliente, Não Informado";
        /// <summary>
        /// Written to MensagemObrigatoria only when SATHomologacao returns true, so a caller can
        /// show it with every positive result.
        /// </summary>
        private const string cstMsgSATHomologacao = "VERSÃO HOMOLOGAÇÃO, USO EXCLUSIVO PARA TESTES !";

        /// <summary>
        /// Holds the error text of the most recent call. IniciarVariaveis empties it at the start
        /// of each call, and then validation, SATHomologacao or a caught exception's message may
        /// fill it.
        /// </summary>
        private string m_Mensagem;
        /// <summary>
        /// Stays empty unless the last GetRetorno call matched an identifier. In that case it holds
        /// cstMsgSATHomologacao.
        /// </summary>
        private string m_MensagemObrigatoria;
        /// <summary>
        /// Executar and GetRetorno overwrite this with their first argument, so a value set
        /// beforehand does not change what a call does.
        /// </summary>
        public eFuncao Funcao { get; set; }
        /// <summary>
        /// The string of fields separated by cstSepCampos. Each call overwrites it, and the
        /// handlers split it again every time.
        /// </summary>
        public string Parametros { get; set; }
        /// <summary>
        /// Compared case-sensitively in the switch statements. The handlers replace an empty or
        /// null value with "SP" and write that back, so it still reads "SP" after the call.
        /// </summary>
        public string UF { get; set; }
        /// <summary>
        /// Read-only from outside. Only the class writes m_Mensagem.
        /// </summary>
        public string Mensagem
        {
            get { return m_Mensagem; }
        }

        public string MensagemObrigatoria
        {
            get { return m_MensagemObrigatoria; }
        }

        /// <summary>
        /// Starts in a state that ValidarDados would reject, with both messages empty. Reading
        /// Mensagem or MensagemObrigatoria before any call therefore gives empty strings, not null.
        /// </summary>
        public PosFiscalClient()
        {
            Funcao = eFuncao.fncNenhum;
            Parametros = string.Empty;
            UF = string.Empty;
            IniciarVariaveis();
        }

        /// <summary>
        /// The type of the returned object depends on the outcome: the string from DFeMensagem for
        /// fncDFeMensagem, a boxed false for any other valid function, and null after a validation
        /// failure or a caught exception. For example, Executar(eFuncao.fncDFeMensagem, "RJ")
        /// returns the RJ text, while Executar() with no arguments returns null and leaves
        /// cstMsgFuncao in Mensagem.
        /// </summary>
        public Object Executar(
            eFuncao eFNC = eFuncao.fncNenhum
            , string sUF = ""
            , string sParametros = "")
        {
            // Stays null on the validation-failure and exception paths, so a caller can tell those
            // apart from the boxed false given for an unsupported function.
            Object Retorno = null;

            // The handlers read only the properties, never these arguments, so the arguments must
            // be copied here before dispatch.
            Funcao = eFNC;
            UF = sUF;
            Parametros = sParametros;

            try
            {
                // Clearing happens before validation so that a message left by an earlier call
                // cannot survive into this one.
                IniciarVariaveis();
                // On failure ValidarDados has already written Mensagem and Retorno stays null.
                if (ValidarDados())
                {
                    if (eFNC == eFuncao.fncDFeMensagem)
                    {
                        Retorno = DFeMensagem();
                    }

                    else
                    {
                        Retorno = false;//Retorno padrão para qualquer outra função
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is not rethrown. Its text becomes Mensagem, and the method returns
                // whatever Retorno held when the handler threw, which is still null here.
                m_Mensagem = ex.Message;
            }

            return Retorno;
        }

        /// <summary>
        /// Boolean counterpart of Executar, used for the identifier check. It returns true only
        /// when fncSATHomologacao is requested and SATHomologacao finds a match. A failed
        /// validation, any other function and a caught exception all return false, so only Mensagem
        /// tells them apart. For example, GetRetorno(eFuncao.fncSATHomologacao, "SP", "0022|1")
        /// returns true and sets MensagemObrigatoria.
        /// </summary>
        public bool GetRetorno(
            eFuncao eFNC = eFuncao.fncNenhum
            , string sUF = ""
            , string sParametros = "")
        {
            // Starts false, so every path that skips SATHomologacao or leaves it early returns
            // false.
            bool bRetorno = false;

            // As in Executar, the arguments go into the properties because SATHomologacao reads UF
            // and Parametros from there.
            Funcao = eFNC;
            UF = sUF;
            Parametros = sParametros;

            try
            {
                // Clears both messages first, so a false result here never carries the notice left
                // by an earlier true result.
                IniciarVariaveis();
                if (ValidarDados())
                {
                    if (eFNC == eFuncao.fncSATHomologacao)
                    {
                        bRetorno = SATHomologacao();
                    }

                    else
                    {
                        bRetorno = false;//Retorno padrão para qualquer outra função
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception inside SATHomologacao, such as an out-of-range read of the second
                // field, ends up here. Mensagem gets the exception text and bRetorno keeps false,
                // because the assignment never completed.
                m_Mensagem = ex.Message;
            }

            return bRetorno;
        }

        /// <summary>
        /// Returns a fixed text chosen only by UF. Every UF other than "RJ", including the "SP"
        /// default, gives an empty string.
        /// </summary>
        private string DFeMensagem()
        {
            string sRetorno = "";
            // An empty or null UF becomes "SP" and is stored back in the property, which the
            // caller can see after the call.
            UF = string.IsNullOrEmpty(UF) ? "SP" : UF;
            
            string[] sCampos = Parametros.Split(cstSepCampos);
            
            // The match is exact and case-sensitive, so "rj" falls to default and the result is
            // "".
            switch (UF)
            {
                // The only state that has a text.
                case "RJ":
                    sRetorno = "PROCON-RJ: TEL 151 (AV RIO BRANCO 25 ANDAR 5 CENTRO). CODECON: TEL 0800 2827060 (R. DA ALFANDEGA 8 CENTRO)";
                    break;
                default:
                    break;
            }

            return sRetorno;
        }

        /// <summary>
        /// Resets both outputs to empty strings. The constructor and the start of every public call
        /// run it, so the messages reflect only the latest request.
        /// </summary>
        private void IniciarVariaveis()
        {
            m_Mensagem = string.Empty;
            m_MensagemObrigatoria = string.Empty;
        }

        //A3 - Versão Homologação
        private bool SATHomologacao()
        {
            // Starts false, so any state or selector not matched below leaves the result false.
            bool bRetorno = false;
            string[] sCampos;
            string sID = string.Empty;

            // Uses the same default as DFeMensagem: an empty UF is treated as "SP" and stored in
            // the property.
            UF = string.IsNullOrEmpty(UF) ? "SP" : UF;

            // Split always returns at least one element, so sCampos[0] exists. For Parametros
            // "1234" the array is {"1234"} and has no second field.
            sCampos = Parametros.Split(cstSepCampos);
            // The identifier is compared by exact string equality, so "4" and "0004" are different
            // values and leading zeros matter.
            sID = sCampos[0];

            // An empty identifier skips every lookup, reports cstMsgContrato and returns false.
            if (!string.IsNullOrEmpty(sID))
            {
                // Each case tests the identifier against fixed sets, and most sets depend on the
                // second field. Within a case a later test only runs while bRetorno is still
                // false, so the first match decides the result and nothing sets it back to false.
                switch (UF)
                {
                    // BA and MG read sCampos[1] with no length check, so Parametros needs a '|'
                    // here. Without one, GetRetorno's catch records the error. With BA, "0016|20"
                    // is true and "0016|10" is false.
                    case "BA":
                        bRetorno = false;
                        if (!bRetorno && sCampos[1] == "20")
                        {
                            bRetorno = (sID == "0016");
                        }
                        break;
                    // Same shape as BA: a single identifier, accepted only with selector "20".
                    case "MG":
                        bRetorno = false;
                        if (!bRetorno && sCampos[1] == "20")
                        {
                            bRetorno = (sID == "0293");
                        }
                        break;
                    // MT, MS and PB never read the second field, so "1234" and "1234|x" give the
                    // same result.
                    case "MT":
                        bRetorno = (sID == "1234") || (sID == "8889");
                        break;
                    case "MS":
                        bRetorno = (sID == "1234") || (sID == "8889");
                        break;
                    case "PB":
                        bRetorno = (sID == "1234") || (sID == "8889");
                        break;
                    // For PR, "2321" matches with any second field, other identifiers need a
                    // specific selector, and "99" accepts any non-empty identifier. Traced,
                    // "5555|99" is true while "1977|20" is false, because "1977" is accepted only
                    // with "10".
                    case "PR":
                        bRetorno = false;
                        if (!bRetorno)
                        {
                            bRetorno = (sID == "2321");
                        }
                        if (!bRetorno && sCampos[1] == "10")
                        {
                            bRetorno = (sID == "1977");
                        }
                        if (!bRetorno && sCampos[1] == "20")
                        {
                            bRetorno = (sID == "0108") || (sID == "1504") || (sID == "2054");
                        }
                        if (!bRetorno && sCampos[1] == "99")
                        {
                            bRetorno = true;
                        }
                        break;
                    // For RJ, the first three identifiers match before the second field is read,
                    // so "1234" alone returns true thanks to short-circuiting. "5555" alone,
                    // however, reaches the sCampos[1] read and needs a second field.
                    case "RJ":
                        bRetorno = (sID == "1234") || (sID == "8889") || (sID == "0246");
                        if (!bRetorno && sCampos[1] == "10")
                        {
                            bRetorno = (sID == "1255") || (sID == "0172");
                        }
                        if (!bRetorno && sCampos[1] == "20")
                        {
                            bRetorno = (sID == "0042") || (sID == "0125") || (sID == "0299") || (sID == "0377") || (sID == "1334") || (sID == "5198");
                        }
                        if (!bRetorno && sCampos[1] == "50")
                        {
                            bRetorno = (sID == "0175");
                        }
                        if (!bRetorno && sCampos[1] == "99")
                        {
                            bRetorno = true;
                        }
                        break;
                    // RS checks the length before reading field 1, so Parametros without '|' is
                    // accepted and reaches the final unconditional test. "0077" and "0077|10" both
                    // return true, and "4175" matches with either "10" or "20".
                    case "RS":
                        if (sCampos.Length > 1 && !string.IsNullOrEmpty(sCampos[1]) && !bRetorno && sCampos[1] == "10")
                        {
                            bRetorno = (sID == "0028") || (sID == "0033") || (sID == "0059") || (sID == "0101") || (sID == "0107") || (sID == "4141") || (sID == "4175") || (sID == "4223") || (sID == "4298");
                        }
                        if (!bRetorno && sCampos.Length > 1 && sCampos[1] == "20")
                        {
                            bRetorno = (sID == "0023") || (sID == "0793") || (sID == "4142") || (sID == "4175") || (sID == "4292");
                        }
                        if (!bRetorno)
                        {
                            bRetorno = (sID == "0077") || (sID == "1737");
                        }
                        break;
                    // SC also checks the length. Unlike PR and RJ, its "99" selector does not
                    // accept every identifier: it adds only "1653".
                    case "SC":
                        bRetorno = (sID == "0041") || (sID == "1234") || (sID == "8889");
                        if (!bRetorno && sCampos.Length > 1 && !string.IsNullOrEmpty(sCampos[1]) && sCampos[1] == "99")
                        {
                            bRetorno = (sID == "1653");
                        }
                        break;
                    // The selector-dependent tests for SP run only when a non-empty second field
                    // exists. The two lists after this block apply with or without a second field.
                    case "SP":
                        if (sCampos.Length > 1 && !string.IsNullOrEmpty(sCampos[1]))
                        {
                            // Selectors are compared as strings, so "01" does not match "1".
                            if (!bRetorno && sCampos[1] == "1")
                            {
                                bRetorno = (sID == "0022");
                            }
                            if (!bRetorno && sCampos[1] == "2")
                            {
                                bRetorno = (sID == "1909");
                            }
                            if (!bRetorno && sCampos[1] == "5")
                            {
                                bRetorno = (sID == "690");
                            }
                            if (!bRetorno && sCampos[1] == "10")
                            {
                                bRetorno = (sID == "2124") || (sID == "3525") || (sID == "3564") || (sID == "3655") || (sID == "3657") || (sID == "3805") || (sID == "3901");
                            }
                            // In this block only the first list requires selector "10". The list
                            // after it has no selector test, so its identifiers match for any
                            // non-empty second field; "0136|1" is true, for example.
                            if (!bRetorno)
                            {
                                if (sCampos[1] == "10")
                                {
                                    bRetorno =
                                                (sID == "0002")
                                                || (sID == "4")
                                                || (sID == "0008")
                                                || (sID == "0038")
                                                || (sID == "0201")
                                                || (sID == "0209")
                                                || (sID == "0261")
                                                || (sID == "0330")
                                                || (sID == "1001")
                                                || (sID == "1034")
                                                || (sID == "1038")
                                                || (sID == "1225")
                                                || (sID == "1237")
                                                || (sID == "1746")
                                                || (sID == "1884")
                                                || (sID == "1907")
                                                || (sID == "1956")
                                                || (sID == "2150")
                                                || (sID == "2437")
                                                || (sID == "2577")
                                                || (sID == "3504")
                                                || (sID == "3512")
                                                || (sID == "3518")
                                                || (sID == "3524")
                                                || (sID == "3531")
                                                || (sID == "3532")
                                                || (sID == "3545")
                                                || (sID == "3546")
                                                || (sID == "3552")
                                                || (sID == "3559")
                                                || (sID == "3564")
                                                || (sID == "3570")
                                                || (sID == "3580")
                                                || (sID == "3584")
                                                || (sID == "3585")
                                                || (sID == "3638")
                                                || (sID == "3642")
                                                || (sID == "3663")
                                                || (sID == "3669")
                                                || (sID == "3672")
                                                || (sID == "3675")
                                                || (sID == "3685")
                                                || (sID == "3691")
                                                || (sID == "3698")
                                                || (sID == "3717")
                                                || (sID == "3723")
                                                || (sID == "3739")
                                                || (sID == "3743")
                                                || (sID == "3758")
                                                || (sID == "3779")
                                                || (sID == "3789")
                                                || (sID == "3797")
                                                || (sID == "3812")
                                                || (sID == "3813")
                                                || (sID == "3815")
                                                || (sID == "3817")
                                                || (sID == "3819")
                                                || (sID == "3823")
                                                || (sID == "3824")
                                                || (sID == "3826")
                                                || (sID == "3835")
                                                || (sID == "3842")
                                                || (sID == "3843")
                                                || (sID == "3844")
                                                || (sID == "3849")
                                                || (sID == "3851")
                                                || (sID == "3858")
                                                || (sID == "3859")
                                                || (sID == "3866")
                                                || (sID == "3871")
                                                || (sID == "3876")
                                                || (sID == "3878")
                                                || (sID == "3883")
                                                || (sID == "3884")
                                                || (sID == "3890")
                                                || (sID == "3894")
                                                || (sID == "3939")
                                                || (sID == "3946")
                                                || (sID == "3948")
                                                || (sID == "3958")
                                                || (sID == "0905")
                                                || (sID == "99999999")
                                                || (sID == "88888888")
                                                || (sID == "77777777");
                                }
                                // Not tied to a selector value. It is reached for any non-empty
                                // second field when nothing earlier matched.
                                if (!bRetorno)
                                {
                                    bRetorno =
                                                (sID == "0136")
                                                || (sID == "0157")
                                                || (sID == "1367")
                                                || (sID == "1492")
                                                || (sID == "2198")
                                                || (sID == "3565")
                                                || (sID == "3582")
                                                || (sID == "3652")
                                                || (sID == "3676")
                                                || (sID == "3765")
                                                || (sID == "3790")
                                                || (sID == "3879")
                                                || (sID == "3886")
                                                || (sID == "3887")
                                                || (sID == "3888")
                                                || (sID == "3889")
                                                || (sID == "3893")
                                                || (sID == "3897")
                                                || (sID == "3899")
                                                || (sID == "3900")
                                                || (sID == "3904")
                                                || (sID == "3905")
                                                || (sID == "3906")
                                                || (sID == "3907")
                                                || (sID == "3914")
                                                || (sID == "3917")
                                                || (sID == "3918")
                                                || (sID == "3919")
                                                || (sID == "3927")
                                                || (sID == "3928")
                                                || (sID == "3960")
                                                || (sID == "3987")
                                                || (sID == "5130");
                                }
                            }
                            // Same layout for "20": the first list requires "20" and the one after
                            // it applies to any non-empty second field.
                            if (!bRetorno)
                            {
                                if (sCampos[1] == "20")
                                {
                                    bRetorno =
                                                (sID == "4")
                                                || (sID == "0008")
                                                || (sID == "0014")
                                                || (sID == "0025")
                                                || (sID == "0045")
                                                || (sID == "0046")
                                                || (sID == "0066")
                                                || (sID == "0068")
                                                || (sID == "0088")
                                                || (sID == "0144")
                                                || (sID == "0148")
                                                || (sID == "0154")
                                                || (sID == "0156")
                                                || (sID == "0159")
                                                || (sID == "0184")
                                                || (sID == "0200")
                                                || (sID == "0201")
                                                || (sID == "0205")
                                                || (sID == "0214")
                                                || (sID == "0225")
                                                || (sID == "0228")
                                                || (sID == "0257")
                                                || (sID == "0260")
                                                || (sID == "0261")
                                                || (sID == "0307")
                                                || (sID == "0314")
                                                || (sID == "0350")
                                                || (sID == "0466")
                                                || (sID == "0884")
                                                || (sID == "1225")
                                                || (sID == "1269")
                                                || (sID == "1285")
                                                || (sID == "1650")
                                                || (sID == "1870")
                                                || (sID == "1907")
                                                || (sID == "2150")
                                                || (sID == "2198")
                                                || (sID == "2437")
                                                || (sID == "3504")
                                                || (sID == "3512")
                                                || (sID == "3518")
                                                || (sID == "3524")
                                                || (sID == "3546")
                                                || (sID == "3552")
                                                || (sID == "3559")
                                                || (sID == "3564")
                                                || (sID == "3580")
                                                || (sID == "3584")
                                                || (sID == "3585")
                                                || (sID == "3638")
                                                || (sID == "3669")
                                                || (sID == "3672")
                                                || (sID == "3675")
                                                || (sID == "3685")
                                                || (sID == "3691")
                                                || (sID == "3698")
                                                || (sID == "3723")
                                                || (sID == "3739")
                                                || (sID == "3743")
                                                || (sID == "3758")
                                                || (sID == "3789")
                                                || (sID == "3812")
                                                || (sID == "3824")
                                                || (sID == "3835")
                                                || (sID == "3842")
                                                || (sID == "3843")
                                                || (sID == "3844")
                                                || (sID == "3849")
                                                || (sID == "3851")
                                                || (sID == "3876")
                                                || (sID == "3878")
                                                || (sID == "3939")
                                                || (sID == "3946")
                                                || (sID == "3948")
                                                || (sID == "5137")
                                                || (sID == "9257")
                                                || (sID == "99999999")
                                                || (sID == "88888888")
                                                || (sID == "77777777");
                                }
                                if (!bRetorno)
                                {
                                    // Traced with "0003|5": the "5" test fails, the "10" and "20"
                                    // lists are skipped, and this list matches, giving true.
                                    bRetorno =
                                                (sID == "0003")
                                                || (sID == "0005")
                                                || (sID == "0009")
                                                || (sID == "0012")
                                                || (sID == "0015")
                                                || (sID == "0018")
                                                || (sID == "0020")
                                                || (sID == "0021")
                                                || (sID == "0025")
                                                || (sID == "0026")
                                                || (sID == "0028")
                                                || (sID == "0029")
                                                || (sID == "0039")
                                                || (sID == "0040")
                                                || (sID == "0063")
                                                || (sID == "0065")
                                                || (sID == "0080")
                                                || (sID == "0083")
                                                || (sID == "0094")
                                                || (sID == "0097")
                                                || (sID == "0098")
                                                || (sID == "0099")
                                                || (sID == "0101")
                                                || (sID == "0109")
                                                || (sID == "0123")
                                                || (sID == "0130")
                                                || (sID == "0131")
                                                || (sID == "0134")
                                                || (sID == "0136")
                                                || (sID == "0148")
                                                || (sID == "0157")
                                                || (sID == "0158")
                                                || (sID == "0161")
                                                || (sID == "0167")
                                                || (sID == "0170")
                                                || (sID == "0181")
                                                || (sID == "0193")
                                                || (sID == "0201")
                                                || (sID == "0202")
                                                || (sID == "0208")
                                                || (sID == "0209")
                                                || (sID == "0220")
                                                || (sID == "0227")
                                                || (sID == "0229")
                                                || (sID == "0230")
                                                || (sID == "0231")
                                                || (sID == "0235")
                                                || (sID == "0247")
                                                || (sID == "0269")
                                                || (sID == "0300")
                                                || (sID == "0301")
                                                || (sID == "0305")
                                                || (sID == "0307")
                                                || (sID == "0313")
                                                || (sID == "0333")
                                                || (sID == "0362")
                                                || (sID == "0391")
                                                || (sID == "0402")
                                                || (sID == "0477")
                                                || (sID == "0720")
                                                || (sID == "0822")
                                                || (sID == "1201")
                                                || (sID == "1224")
                                                || (sID == "1234")
                                                || (sID == "1367")
                                                || (sID == "1412")
                                                || (sID == "1492")
                                                || (sID == "1549")
                                                || (sID == "1578")
                                                || (sID == "1671")
                                                || (sID == "1756")
                                                || (sID == "3582")
                                                || (sID == "3652")
                                                || (sID == "3676")
                                                || (sID == "3765")
                                                || (sID == "3790")
                                                || (sID == "3879")
                                                || (sID == "3884")
                                                || (sID == "3889")
                                                || (sID == "3893")
                                                || (sID == "3897")
                                                || (sID == "3899")
                                                || (sID == "3900")
                                                || (sID == "3904")
                                                || (sID == "3905")
                                                || (sID == "3906")
                                                || (sID == "3907")
                                                || (sID == "3914")
                                                || (sID == "3917")
                                                || (sID == "3918")
                                                || (sID == "3919")
                                                || (sID == "3927")
                                                || (sID == "3928")
                                                || (sID == "3987")
                                                || (sID == "5130");
                                }
                            }
                            // Selectors "21" and "30" each accept a short list of their own.
                            if (!bRetorno && sCampos[1] == "21")
                            {
                                bRetorno = (sID == "0008");
                            }
                            if (!bRetorno && sCampos[1] == "30")
                            {
                                bRetorno = (sID == "4") || (sID == "0008") || (sID == "3559") || (sID == "3849");
                            }
                            // "99" accepts any identifier that reached this point, which is always
                            // non-empty because of the earlier check.
                            if (!bRetorno && sCampos[1] == "99")
                            {
                                bRetorno = true;
                            }
                        }
                        // Outside the second-field check, so these lists apply with or without a
                        // second field. "3513" alone returns true, for example.
                        if (!bRetorno)
                        {
                            bRetorno =
                                        (sID == "2145")
                                        || (sID == "3513")
                                        || (sID == "3518")
                                        || (sID == "3608")
                                        || (sID == "3616")
                                        || (sID == "3621")
                                        || (sID == "3627")
                                        || (sID == "3630")
                                        || (sID == "3631")
                                        || (sID == "3639")
                                        || (sID == "3675")
                                        || (sID == "3701")
                                        || (sID == "3739")
                                        || (sID == "3896");
                        }
                        // Traced with empty UF and Parametros "1234": UF becomes "SP", there is no
                        // second field so the block above is skipped, the previous list fails and
                        // this one matches, giving true.
                        if (!bRetorno)
                        {
                            bRetorno =
                                        (sID == "0060")
                                        || (sID == "1234")
                                        || (sID == "1659")
                                        || (sID == "2222")
                                        || (sID == "3509")
                                        || (sID == "3533")
                                        || (sID == "3541")
                                        || (sID == "3619")
                                        || (sID == "3645")
                                        || (sID == "3691")
                                        || (sID == "3693")
                                        || (sID == "3712")
                                        || (sID == "3730")
                                        || (sID == "3736")
                                        || (sID == "3780")
                                        || (sID == "3809")
                                        || (sID == "3850")
                                        || (sID == "3922")
                                        || (sID == "3945")
                                        || (sID == "6573")
                                        || (sID == "7777")
                                        || (sID == "2321")
                                        || (sID == "8888")
                                        || (sID == "8889");
                        }
                        break;
                    // Any other state, including a lower-case code, matches only on selector "99",
                    // read without a length check. "AM" with "5555|99" is true and with "5555|10"
                    // is false.
                    default:
                        if (sCampos[1] == "99")
                        {
                            bRetorno = true;
                        }
                        break;
                }
                // Only a positive result sets the notice. A false result leaves
                // MensagemObrigatoria as IniciarVariaveis left it.
                if (bRetorno)
                {
                    m_MensagemObrigatoria = cstMsgSATHomologacao;
                }
            }
            else
            {
                // Reached only for an empty identifier, and the result stays false.
                m_Mensagem = cstMsgContrato;
            }

            // The caller gets only this flag, and GetRetorno passes it through unchanged.
            return bRetorno;
        }

        /// <summary>
        /// Rejects only fncNenhum. UF and Parametros are not checked here, so empty values pass and
        /// are handled by the "SP" default or the empty-identifier branch.
        /// </summary>
        private bool ValidarDados()
        {
            bool bRetorno = (Funcao != eFuncao.fncNenhum);
            if (!bRetorno)
            {
                m_Mensagem = cstMsgFuncao;
            }

            return bRetorno;
        }
    }
}
