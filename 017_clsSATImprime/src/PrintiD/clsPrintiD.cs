/*
 * Drives a printer through the shared CIDPrinter driver for four jobs: opening the cash drawer,
 * reading its state, printing a SAT extract read from XML, and printing free text. Executar
 * rewrites Porta, opens the driver, dispatches on QualFuncao and closes the driver in its finally
 * block. Each helper sets iRetImpressora to the error constant before its driver call and to the
 * OK constant only after the call returns. Helpers pass exception messages to
 * clsPublicas.AtualizarRetorno, and Executar turns the combined boolean into the final code and
 * message. Both print paths read the asTexto lines: the SAT path interprets formatting tags line
 * by line, while the free-text path sends raw text in chunks that are split at cut markers.
 */
using System;
using System.Linq;
using System.Text;
using clsSATImprime.Classes;
using CIDPrinter;
using System.Xml;

namespace clsSATImprime.PrintiD
{
    public class clsPrintiD
    {
        /// <summary>
        /// Static, so every clsPrintiD instance drives the same driver object. Two instances used
        /// at once would share one Iniciar/Finalizar cycle.
        /// </summary>
        public static CIDPrinter.ICIDPrint cidPrinter = new CIDPrinter.CIDPrintiD();
        /// <summary>
        /// Shared status written by each printer helper: cstImpressoraEr before the driver call,
        /// cstImpressoraOk after it returns. Executar reports this value as the code when a job
        /// fails without its own message. It keeps -999999 until a helper first runs.
        /// </summary>
        private int iRetImpressora = -999999;
        private const int cstImpressoraOk = 1;
        private const int cstImpressoraEr = 0;
        private char[] cCmdImpZera = { (char)0x1B, (char)0x40, (char)0x1D, (char)0xF9, (char)0x20, (char)0x30 };
        private char[] cCmdAtivarBemaPos = { (char)0x1D, (char)0xF9, (char)0x20, (char)0x00,
                                             (char)0x1B, (char)0x74, (char)0x08 };
        private char[] cCmdAlinhadoEsquerda = { (char)0x1B, (char)0x61, (char)0x30 }; 
        private char[] cCmdAlinhadoCentro = { (char)0x1B, (char)0x61, (char)0x31 };
        private char[] cCmdAlinhadoDireita = { (char)0x1B, (char)0x61, (char)0x32 };
        /// <summary>
        /// Column widths for normal, condensed (iColunasComprimidos) and bold text. The tag
        /// interpreter uses them to right-align the "left|right" lines and to build
        /// repeated-character lines. The SAT reader receives the first two.
        /// </summary>
        private int iColunas = 48;
        private int iColunasComprimidos = 64;
        private int iColunasBold = 44;
        private bool disposed = false;
        /// <summary>
        /// Lines to print. ImprimirDanfeSAT fills it from the XML reader; for TextoLivre a caller
        /// sets it before Executar. A null value makes TextoLivre succeed without printing.
        /// </summary>
        public string[] asTexto = null;

        /// <summary>
        /// The defaults make XmlTipo 'V' pass the ImprimirDanfeSAT check, so a DanfeSAT call works
        /// without setting it.
        /// </summary>
        public clsPrintiD()
        {

            TipoTextoLivre = "1";
            XmlTipo = 'V';
            RetornoImpressora = String.Empty;
        }

        ~clsPrintiD()
        {
            Dispose(false);
        }
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        /// <summary>
        /// The disposed flag only makes repeated calls return early; no driver resources are
        /// released here, because Executar already calls Finalizar.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
                return;

            disposed = true;
        }


        #region Propriedades
        public string assinaturaQRCODEVenda { get; set; }

        public string ChavedeAcesso { get; set; }

        /// <summary>
        /// Codigo and Mensagem read the static clsRetorno state. Every instance therefore sees the
        /// last result recorded by any of them.
        /// </summary>
        public string Codigo
        {
            get
            {
                return clsRetorno.Codigo;
            }
        }

        public string DadosAdicionaisCfg { get; set; }

        public string DLLName { get; set; }

        public clsPublicas.eTipoImpressora Impressora { get; set; }

        public clsPublicas.eQualFuncao QualFuncao { get; set; }

        public string Mensagem
        {
            get
            {
                return clsRetorno.Mensagem;
            }
        }


        public string Porta { get; set; }

        public string PortaCfg { get; set; }

        public string QrCode { get; set; }

        public string RetornoImpressora { get; set; }

        /// <summary>
        /// Only the value 1 selects a full cut in AcionarGuilhotina. Any other value, including the
        /// default 0, gives a partial cut.
        /// </summary>
        public int tpAcionarGuilhotina { get; set; }

        public string tpAmb { get; set; }

        public string tpExtrato { get; set; }

        public clsPublicas.eTamanho Tamanho { get; set; }

        public string TipoTextoLivre { get; set; }

        public string Xml { get; set; }

        public string XmlFile { get; set; }

        public char XmlTipo { get; set; }


        #endregion

        /// <summary>
        /// Returns true only when the chosen job fully succeeded. Every outcome also leaves a code
        /// and message in clsRetorno: the success message, a helper's exception text, the "in
        /// development" code for other printer types, or the generic error.
        /// </summary>
        public bool Executar()
        {
            bool bRetorno = false;
            bool bFechaPorta = false;
            // Records a start message so the check below can tell whether any helper wrote its own
            // error since.
            clsPublicas.AtualizarRetorno("-1", "PRINTID.Imprimir (%1)", "INICIO");
            string sMensagemInicio = clsRetorno.Mensagem;
            try
            {
                // Port text is normalised: null, empty or "usb" in any case becomes "USB", and any
                // other value is prefixed, so "3" becomes "COM3".
                if ((String.IsNullOrEmpty(Porta)) || String.Equals(Porta, "usb", StringComparison.InvariantCultureIgnoreCase))
                {
                    Porta = "USB";
                }
                else
                {
                    Porta = "COM" + Porta;
                }
                // Only the PrintiD type reaches the driver. Other types record -500005 and return
                // false, and that message is kept because it differs from the start message.
                switch (Impressora)
                {
                    case clsPublicas.eTipoImpressora.PrintiD:
                        if (AbrirPorta())
                        {
                            bFechaPorta = true;
                            switch (QualFuncao)
                            {
                                case clsPublicas.eQualFuncao.AcionarGaveta:
                                    bRetorno = AcionarGaveta();
                                    break;
                                case clsPublicas.eQualFuncao.DanfeSAT:
                                    // XmlFile wins when it is set; otherwise the in-memory Xml
                                    // string is passed. Either one ends up in the reader's XmlFile
                                    // property.
                                    bRetorno = ImprimirDanfeSAT(XmlTipo, ((!String.IsNullOrEmpty(XmlFile)) ?  XmlFile : Xml));
                                    break;
                                case clsPublicas.eQualFuncao.StatusGaveta:
                                    bRetorno = StatusGaveta();
                                    break;
                                case clsPublicas.eQualFuncao.TextoLivre:
                                    // TextoLivre with no lines counts as success, so the success
                                    // message is written without printing anything.
                                    if (asTexto != null)
                                    {
                                        bRetorno = ImprimirTextoLivreTX(2);
                                    }
                                    else
                                    {
                                        bRetorno = true;
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                        break;
                    default:
                        clsPublicas.AtualizarRetorno("-500005", "Impressora: Em Desenvolvimento", "");
                        break;
                }
                if (!bRetorno)
                {
                    // Keeps any message a helper already recorded. The generic printer error is
                    // written only when clsRetorno.Mensagem is empty or still the start-up one.
                    if (String.IsNullOrEmpty(clsRetorno.Mensagem) || clsRetorno.Mensagem == sMensagemInicio)
                    {
                        clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), "Erro Retornado Pela Impressora", "");
                    }
                }
                else
                {
                    clsPublicas.AtualizarRetorno(cstImpressoraOk.ToString(), "Comando Executado com Sucesso", "");
                }
            }
            catch (Exception ex)
            {
                // The exception text is cut to at most 200 characters: a 300-character message
                // keeps its first 200, and a 50-character one is padded to 200 and trimmed back to
                // 50.
                clsPublicas.AtualizarRetorno("999999", "PRINTID.Imprimir: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }
            finally
            {
                // The driver is closed only if AbrirPorta succeeded, even when a helper or the
                // code above threw.
                if (bFechaPorta == true)
                {
                    FecharPorta();
                }
            }
            return bRetorno;
        }

        /// <summary>
        /// Starts the driver with Iniciar. On an exception it records the message with code 0 and
        /// returns false, so Executar skips every job.
        /// </summary>
        private bool AbrirPorta()
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.Iniciar();
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Grows asTexto by one slot and stores sTexto last; a null array becomes a one-element
        /// array. The oIMP argument is not read.
        /// </summary>
        private void addImp(object oIMP, string sTexto)
        {
            int iLinhas = 1;
            if (asTexto != null)
            {
                iLinhas = asTexto.Length + 1;
            }
            Array.Resize(ref asTexto, iLinhas);
            asTexto[asTexto.Length - 1] = sTexto;
        }

        /// <summary>
        /// Kicks the drawer on Pino2 by default. The first ';' segment of DadosAdicionaisCfg is
        /// split on '-', and a second part of exactly "C2" switches to Pino5, so "X-C2;Y" selects
        /// Pino5. Input such as "C2" with no dash, or "-C2", keeps Pino2.
        /// </summary>
        private bool AcionarGaveta()
        {
            string[] sArr;
            char[] cCmdAcionarGaveta = { (char)0x1B, (char)0x70, (char)0x00, (char)0x0A, (char)0x64 };
            char[] cCmdAcionarGavetaC2 = { (char)0x1D, (char)0xF9, (char)0x20, (char)0x00, (char)0x1B,
                                           (char)0x74, (char)0x08, (char)0x1B, (char)0x76, (char)0x8C };
            char[] cCmdAcionarGavetaC3 = { (char)0x1B, (char)0x76, (char)0x8C };
            string sCmd = new string (cCmdAcionarGaveta);
            CIDPrinter.PinoGaveta ePino = CIDPrinter.PinoGaveta.Pino2;

            iRetImpressora = cstImpressoraEr;
            try
            {
                if ((!String.IsNullOrEmpty(DadosAdicionaisCfg)))
                {
                    sArr = DadosAdicionaisCfg.Split(';');
                    if ((sArr != null) && (sArr.Count() >= 1) && (sArr[0] != string.Empty))
                    {
                        sArr = sArr[0].Split('-');
                        if ((sArr != null) && (sArr.Count() >= 2) && (sArr[0] != string.Empty))
                        {
                            if (string.Compare(sArr[1], "C2")==0)
                            {
                                sCmd = new string (cCmdAcionarGavetaC2);
                                ePino = CIDPrinter.PinoGaveta.Pino5;
                            }
                            else if (string.Compare(sArr[1], "C3")==0)
                            {
                                sCmd = new string (cCmdAcionarGavetaC3);
                            }
                        }
                    }
                }
                // The two numbers are passed to the driver unchanged whatever the configuration.
                cidPrinter.AbrirGaveta(ePino, 200, 250);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Cuts the paper. It returns false only if the driver throws, and then records that
        /// message.
        /// </summary>
        private bool AcionarGuilhotina()
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.AtivarGuilhotina((tpAcionarGuilhotina == 1) ? CIDPrinter.TipoCorte.TOTAL : CIDPrinter.TipoCorte.PARCIAL);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Encoding.Unicode is UTF-16 little-endian, so each character becomes two bytes; "A" is
        /// sent as 0x41 0x00.
        /// </summary>
        private bool ComandoTXExecutar(string sComando)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.EnviarComando(System.Text.Encoding.Unicode.GetBytes(sComando));
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        private bool ConfigurarBarras()
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.ConfigurarCodigoDeBarras(50, 2, CIDPrinter.PosicaoCaracteresBarras.NENHUMA);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }


        /// <summary>
        /// Sends a raw three-byte command whose last byte is the spacing. The cast keeps only the
        /// low eight bits, so 270 would be sent as 14.
        /// </summary>
        private bool EspacoEntreLinhas(int iEspacamento)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                byte[] cmd = new byte[] { 0x1b, 0x33, (byte)iEspacamento };
                cidPrinter.EnviarComando(cmd);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }
        
        /// <summary>
        /// Close errors are swallowed and true is always returned. A failed close therefore never
        /// changes Executar's result or message.
        /// </summary>
        private bool FecharPorta()
        {
            try
            {
                cidPrinter.Finalizar();
            }
            catch (Exception)
            {
            }
            return true;
        }

        private bool ImprimeBarrasCODE128(string sCodigo)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {

                cidPrinter.ImprimirCodigoDeBarras(sCodigo, TipoCodigoBarras.Code128);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// The text becomes the QR payload, with module size 4 and the driver's ZERO correction
        /// level and TRES model.
        /// </summary>
        private bool ImprimeQrCode(string sCodigo)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.ImprimirCodigoQR(sCodigo, 4, QRCorrecaoErro.ZERO, QRModelo.TRES);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Only 'V' and 'C' are accepted; any other cFuncao returns false without touching the
        /// printer. A successful parse replaces asTexto with the reader's lines, and the tag
        /// interpreter then prints them with one trailing line feed.
        /// </summary>
        private bool ImprimirDanfeSAT(char cFuncao, string sStr)
        {
            bool bRetorno = false;
            if (cFuncao == 'V' || cFuncao == 'C')
            {
            clsLerXML Ler = new clsLerXML();
                Ler.ColunasComprimido = iColunasComprimidos;
                Ler.ColunasNormal = iColunas;
                Ler.XmlFile = sStr;
                Ler.tpExtrato = this.tpExtrato;
                if (Ler.Ler())
                {
                    this.asTexto = Ler.asTexto;
                    bRetorno = ImprimirTextoLivre(1);
                }
                Ler = null;
            }
            return bRetorno;
        }
        

        /// <summary>
        /// Prints asTexto line by line, reading tags from each line and printing the text with all
        /// tags removed. It stops at the first failed step. On success it feeds iLinhas blank lines
        /// and cuts the paper. A null asTexto returns false.
        /// </summary>
        private bool ImprimirTextoLivre(int iLinhas = 7, bool bNewLineInAll=false)
        {
            bool bRetorno = false;
            string[] sPadRight;
            string sTexto = string.Empty;
            string str = string.Empty;
            // The slots are condensed, italic, underline, expanded and bold. Values persist from
            // line to line until a TAGi_n line clears them all. The starting 2 in the condensed
            // slot is not 1, so condensed starts off.
            int[] format = new int[] { 2, 0, 0, 0, 0 };
            int iTam = 0;
            if (asTexto != null)
            {
                bRetorno = true;
                // Line spacing and left alignment are set once before the loop. Later alignment
                // changes happen only on lines that carry an alignment tag, so they carry over to
                // the lines after.
                EspacoEntreLinhas(14);
                cidPrinter.AlinharEsquerda();
                for (int x = 0; x < this.asTexto.Length; x++)
                {
                    sTexto = this.asTexto[x];
                    str = Classes.clsPublicas.RemoverTodasTags(sTexto);
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_n))
                    {
                        format[0] = 0;
                        format[1] = 0;
                        format[2] = 0;
                        format[3] = 0;
                        format[4] = 0;
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_c))
                    {
                        format[0] = 1;
                    }
                    // Checked after TAGi_c, so a line with both tags ends up not condensed.
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_fe))
                    {
                        format[0] = 0;
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_i))
                    {
                        format[1] = 1;
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_s))
                    {
                        format[2] = 1;
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_e))
                    {
                        format[3] = 1;
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_b))
                    {
                        format[4] = 1;
                    }

                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ae))
                    {
                        cidPrinter.AlinharEsquerda();
                    }
                    else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ad))
                    {
                        cidPrinter.AlinharDireita();
                    }
                    else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ce))
                    {
                        cidPrinter.AlinharCentral();
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_replicate))
                    {
                        // Builds a full-width line from the first remaining character, using the
                        // normal 48 columns even when condensed or bold is active. A line whose
                        // text is empty after tags are removed throws here.
                        str = clsPublicas.PadCenter(string.Empty, this.iColunas, str[0]);
                    }
                    // Right-aligns "left|right" into the active width. With 48 columns,
                    // "Total|10,00" pads "Total" to 43 and appends the 5-character value. Segments
                    // after the second are dropped. A longer left part is not truncated, and a
                    // right part wider than the width makes PadRight throw.
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ajustar))
                    {
                        sPadRight = str.Split('|');
                        if (sPadRight.Length > 1)
                        {
                            if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_c))
                            {
                                iTam = this.iColunasComprimidos;
                            }
                            else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_b))
                            {
                                iTam = this.iColunasBold;
                            }
                            else
                            {
                                iTam = this.iColunas;
                            }
                            str = sPadRight[1];
                            str = sPadRight[0].PadRight((iTam - str.Length), ' ') + str;
                        }
                    }
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_l))
                    {
                        str = str + Environment.NewLine;
                    }
                    // Barcode lines print the tag-free text as the code and then only a line feed,
                    // so the payload is not also printed as text.
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_code128))
                    {
                        bRetorno = ConfigurarBarras();
                        bRetorno = ImprimeBarrasCODE128(str);
                        str = Environment.NewLine;
                    }else
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_qrcode))
                    {
                        bRetorno = ImprimeQrCode(str);
                        str = Environment.NewLine;
                    }
                    if (bNewLineInAll)
                    {
                        str += Environment.NewLine;
                    }

                    // Because of &&, text is not printed after a failed barcode or QR code. A
                    // print failure ends the loop below.
                    if (!String.IsNullOrEmpty(str))
                    {
                        bRetorno = bRetorno && ImprimirTexto(str, format[1], format[2], format[3], format[4], format[0]);
                    }

                    // A cut tag cuts right after its own line, and the loop goes on with the next
                    // line.
                    if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_gui))
                    {
                        bRetorno = AcionarGuilhotina();
                    }
                    if (!bRetorno)
                    {
                        break;
                    }
                }
                if (bRetorno)
                {
                    str = string.Empty;
                    // Builds iLinhas line feeds; with the value 1 used by the SAT path, that is a
                    // single feed.
                    for (int i = 1; i <= iLinhas; i++)
                    {
                        str = str + Environment.NewLine;
                    }
                    if (str != string.Empty)
                    {
                        bRetorno = bRetorno && ImprimirTexto(str);
                    }
                }
                // The final cut runs even after the loop broke on a failure, but && skips it
                // unless everything succeeded.
                bRetorno = bRetorno && this.AcionarGuilhotina();
            }
            return bRetorno;
        }

        /// <summary>
        /// Sends asTexto as raw text without reading tags. Lines are joined with newlines and
        /// flushed in batches. A line containing exactly "&lt;gui&gt;&lt;/gui&gt;" is not printed:
        /// it flushes the batch and triggers a cut. The iLinhas argument is not read.
        /// </summary>
        private bool ImprimirTextoLivreTX(int iLinhas = 7)
        {
            bool bRetorno = false;
            bool bAcionarGuilhotina = false;
            string sTexto = string.Empty;
            string str = Environment.NewLine;
            bRetorno = true;
            if (asTexto != null)
            {
                for (int x = 0; bRetorno && x < this.asTexto.Length; x++)
                {
                    bAcionarGuilhotina = (this.asTexto[x].IndexOf("<gui></gui>") != -1);
                    if (!bAcionarGuilhotina)
                    {
                        sTexto = sTexto + this.asTexto[x] + str;
                    }
                    // A batch is sent once it passes 1899 characters, so each driver call gets
                    // roughly 1900 characters plus one line. A cut marker also forces a send, even
                    // of an empty batch.
                    if ((sTexto.Length > 1899) | bAcionarGuilhotina)
                    {
                        bRetorno = ImprimirTextoTX(sTexto);
                        sTexto = string.Empty;
                        if (!bRetorno)
                        {
                            break;
                        }
                    }
                    if (bAcionarGuilhotina)
                    {
                        bRetorno = bRetorno && AcionarGuilhotina();
                    }
                }
            }
            // Sends whatever is left after the loop, unless an earlier send failed.
            if (!String.IsNullOrEmpty(sTexto))
            {
                bRetorno = bRetorno && ImprimirTextoTX(sTexto);
            }
            // A final cut is added only when the last line handled was not a cut marker, so a text
            // ending in "<gui></gui>" is not cut twice.
            if (!bAcionarGuilhotina)
            {
                bRetorno = bRetorno && this.AcionarGuilhotina();
            }
            return bRetorno;
        }

        /// <summary>
        /// Flags count only when they are exactly 1, so the condensed value 2 from the tag
        /// interpreter's starting state reads as false.
        /// </summary>
        private bool ImprimirTexto(string sTexto, int italico = 0, int sublinhado = 0, int expandido = 0, int negrito = 0, int condensado = 0)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.ImprimirFormatado(sTexto, ((italico == 1) ? true : false), ((sublinhado == 1) ? true : false), ((expandido == 1) ? true : false), ((negrito == 1) ? true : false), ((condensado == 1) ? true : false));
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        private bool ImprimirTextoTX(string sTexto)
        {
            iRetImpressora = cstImpressoraEr;
            try
            {
                cidPrinter.Imprimir(sTexto);
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// RetornoImpressora gets "0" for a closed drawer and "1" for any other state. On an
        /// exception it keeps its earlier value and false is returned.
        /// </summary>
        private bool StatusGaveta()
        {
            CIDPrinter.StatusGaveta eEstado = CIDPrinter.StatusGaveta.ABERTA;
            iRetImpressora = cstImpressoraEr;
            try
            {
                eEstado = cidPrinter.LerStatusGaveta();
                RetornoImpressora = (eEstado == CIDPrinter.StatusGaveta.FECHADA ? "0" : "1");
                iRetImpressora = cstImpressoraOk;
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), ex.Message, "");
            }
            return (iRetImpressora == cstImpressoraOk);
        }
    }


}
