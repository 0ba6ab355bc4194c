/*
 * Drives a receipt printer by writing raw command and text strings to one SerialPort. A caller
 * sets the properties (Porta, QualFuncao, the XML source or asTexto lines) and then calls
 * Executar. Executar normalizes the port name, opens the port with retries and runs the drawer,
 * SAT receipt or free-text routine. It records the outcome through clsPublicas.AtualizarRetorno
 * and closes the port whenever it was opened. Each routine writes through EnviarCMD, and both
 * printing routines end with line feeds and a paper cut.
 */
using CIDPrinter;
using clsSATImprime.Classes;
using System;
using System.IO;
using System.IO.Ports;
using System.Text;
using System.Xml;

namespace clsSATImprime.BEMATECH
{
    internal class clsBemaESCPOS
    {
        //-------------------------------------------------------
        public string assinaturaQRCODEVenda { get; set; }
        public string ChavedeAcesso { get; set; }
        /// <summary>
        /// Codigo and Mensagem are not stored on this instance; they read the shared clsRetorno, so
        /// they show whatever last set it.
        /// </summary>
        public string Codigo { get { return clsRetorno.Codigo; } }
        public string DadosAdicionaisCfg { get; set; }
        public string DLLName { get; set; }
        public clsPublicas.eTipoImpressora Impressora { get; set; }
        public clsPublicas.eQualFuncao QualFuncao { get; set; }
        public string Mensagem { get { return clsRetorno.Mensagem; } }
        public string Porta { get; set; }
        public string PortaCfg { get; set; }
        public string QrCode { get; set; }
        public string RetornoImpressora { get; set; }
        public string tpAmb { get; set; }
        public string tpExtrato { get; set; }
        /// <summary>
        /// A value of 1 selects the second cut sequence in AcionarGuilhotina; any other value
        /// selects the first.
        /// </summary>
        public int tpAcionarGuilhotina { get; set; }
        public clsPublicas.eTamanho Tamanho { get; set; }
        public string TipoTextoLivre { get; set; }
        public string LogoMarca { get; set; }
        public string Xml { get; set; }
        public string XmlFile { get; set; }
        public char XmlTipo { get; set; }
        //-------------------------------------------------------

        private SerialPort oCOM;

        private const int cstImpressoraOk = 1;
        private const int cstImpressoraEr = 0;

        /// <summary>
        /// Reported as the error code when a command or the port fails.
        /// </summary>
        private int iRetImpressora = -999999;

        private bool disposed = false;

        public IntPtr hModule;
        public String[] asTexto;

        //-------------------------------------------------------
        public clsBemaESCPOS()
        {
            // Records an initial result, so Codigo and Mensagem have values even before Executar
            // runs.
            clsPublicas.AtualizarRetorno("-1", "Create BEMATECH", string.Empty);

            this.oCOM = new SerialPort();
            // With ISO-8859-1 each char up to '\xFF' is written as one byte of the same value, so
            // command chars such as '\x008C' reach the printer unchanged.
            this.oCOM.Encoding = Encoding.GetEncoding("ISO-8859-1");
            this.DLLName = Path.Combine(Environment.SystemDirectory, "MP2032.dll");
            // The default 'V' lets ImprimirDanfeSAT proceed; it prints nothing unless XmlTipo is
            // 'V' or 'C'.
            this.XmlTipo = 'V';
            this.RetornoImpressora = string.Empty;
        }

        ~clsBemaESCPOS()
        {
            this.Dispose(false);
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            // The flag makes repeated Dispose calls, and the finalizer after a Dispose, do
            // nothing.
            if (this.disposed) { return; }

            // hModule is freed only on an explicit Dispose, not from the finalizer.
            if (disposing)
            {
                if (this.hModule != IntPtr.Zero)
                {
                    cppInterop.FreeLibrary(this.hModule);
                }
                this.hModule = IntPtr.Zero;
            }
            this.disposed = true;
        }

        //-------------------------------------------------------
        public bool Executar()
        {
            bool bRet = false, bShowErr = true, bPortOpen = false;

            clsPublicas.AtualizarRetorno("-1", "BEMATECH.Imprimir (%1)", "INICIO");

            try
            {
                // A blank value or "usb" in any case selects the name "USB". Anything else is
                // taken as a port number, so "3" becomes "COM3"; a name already starting with COM
                // is kept. Porta is overwritten with the result.
                if (String.IsNullOrEmpty(this.Porta) || this.Porta.Equals("usb", StringComparison.InvariantCultureIgnoreCase))
                {
                    this.Porta = "USB";
                }
                else if (!this.Porta.StartsWith("COM", StringComparison.InvariantCultureIgnoreCase))
                {
                    this.Porta = "COM" + this.Porta;
                }
                if (AbrirPorta(this.Porta))
                {
                    bPortOpen = true;

                    switch (this.QualFuncao)
                    {
                        case clsPublicas.eQualFuncao.AcionarGaveta:
                            {
                                bRet = AcionarGaveta();
                                break;
                            }
                        case clsPublicas.eQualFuncao.DanfeSAT:
                            {
                                // A non-empty XmlFile takes precedence over Xml; either string is
                                // handed to clsLerXML.XmlFile as is.
                                bRet = ImprimirDanfeSAT(this.XmlTipo, (!string.IsNullOrEmpty(this.XmlFile) ? this.XmlFile : this.Xml));
                                break;
                            }
                        case clsPublicas.eQualFuncao.StatusGaveta:
                            {
                                bRet = StatusGaveta();
                                break;
                            }
                        case clsPublicas.eQualFuncao.TextoLivre:
                            {
                                // With no lines set, free text counts as success, and nothing is
                                // printed or cut.
                                if (this.asTexto != null)
                                {
                                    bRet = ImprimirTextoLivre(7);
                                }
                                else
                                {
                                    bRet = true;
                                }
                                break;
                            }
                    }

                    //comandando bema
                    if (!bRet)
                    {
                        if (bShowErr) { clsPublicas.AtualizarRetorno(this.iRetImpressora.ToString(), "Erro Retornado Pela Impressora", ""); }
                    }
                    else
                    {
                        clsPublicas.AtualizarRetorno(cstImpressoraOk.ToString(), "Comando Executado com Sucesso", "");
                    }
                }
                else
                {
                    clsPublicas.AtualizarRetorno(this.iRetImpressora.ToString(), "Erro no Canal de Comunicacao Com a Impressora", "");
                }
            }
            catch (Exception e)
            {
                // Pads to 200 chars, cuts at 200 and trims, so a 350-char message keeps its first
                // 200 chars and a 20-char one comes back unchanged apart from trailing spaces.
                clsPublicas.AtualizarRetorno("999999", "BEMATECH.Imprimir: %1", e.Message.PadRight(200).Substring(0, 200).Trim());
            }
            finally
            {
                // Only a port this call opened is closed, so every call to Executar starts with
                // the port closed.
                if (bPortOpen) { FecharPorta(); }
            }

            return bRet;
        }


        /// <summary>
        /// Retries Open in a tight loop for up to 5000 ms, ignoring each exception. It returns as
        /// soon as the port is open, and returns false once the time runs out.
        /// </summary>
        private bool AbrirPorta(string sPorta)
        {
            DateTime dtInicio = System.DateTime.Now;
            this.oCOM.PortName = sPorta;
            while (!this.oCOM.IsOpen)
            {
                if (System.DateTime.Now.Subtract(dtInicio).TotalMilliseconds > 5000) { break; }
                try
                {
                    this.oCOM.Open();
                }
                catch (Exception)
                { }
            }
            return this.oCOM.IsOpen;
        }
        /// <summary>
        /// Grows asTexto by one slot per call and puts sTexto last: null becomes a 1-element array,
        /// and a 3-element array becomes 4 with the new text at index 3. Each call copies the whole
        /// array.
        /// </summary>
        private void addImp(object oIMP, string sTexto)
        {
            int iQtde = 1;
            if (this.asTexto != null) { iQtde = this.asTexto.Length + 1; }
            Array.Resize(ref this.asTexto, iQtde);
            this.asTexto[this.asTexto.Length - 1] = sTexto;
        }
        /// <summary>
        /// Success only means the sequence was written to the port; no reply from the printer is
        /// read.
        /// </summary>
        private bool AcionarGaveta()
        {
            bool bRet = false;
            char[] chArray5 = { '\x001B', 'v', '\x008C' };
            try
            {
                bRet = this.EnviarCMD(new string(chArray5));
            }
            catch (Exception)
            {
            }
            return bRet;
        }
        private bool AcionarGuilhotina()
        {
            bool bRet = false;
            char[] charArray = { '\x001B', 'm' };
            char[] chArray2 = { '\x001B', 'w' };
            try
            {
                bRet = this.EnviarCMD((this.tpAcionarGuilhotina == 1 ? new string(chArray2) : new string(charArray)));
            }
            catch (Exception)
            {
            }
            return bRet;
        }
        /// <summary>
        /// Any write exception becomes false, so callers see only success or failure.
        /// </summary>
        private bool EnviarCMD(string sCMD)
        {
            bool bRet = false;
            try
            {
                this.oCOM.Write(sCMD);
                bRet = true;
            }
            catch (Exception)
            { }
            return bRet;
        }
        private bool FecharPorta()
        {
            try
            {
                if (this.oCOM != null) { this.oCOM.Close(); }
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        /// <summary>
        /// Each line from clsLerXML loses its trailing spaces and gets one '\n'. Writing stops at
        /// the first failed line, and then the feeds and cut are skipped too.
        /// </summary>
        private bool ImprimirDanfeSAT(char cFuncao, string sStr)
        {
            bool bRet = false;
            string sData = String.Empty;
            int iLinhasFim = 7;
            if (cFuncao == 'V' || cFuncao == 'C')
            {
                clsLerXML oLerXML = new clsLerXML();
                oLerXML.XmlFile = sStr;
                oLerXML.tpExtrato = this.tpExtrato;
                if (oLerXML.Ler())
                {
                    bRet = true;
                    for (int i = 0; i < oLerXML.asTexto.Length; i++)
                    {
                        sData = oLerXML.asTexto[i].TrimEnd(' ') + '\n';
                        bRet = EnviarCMD(sData);
                        if (!bRet) { break; }
                    }
                    if (bRet)
                    {
                        // Because && short-circuits, no further feeds are sent once one write
                        // fails.
                        for (int i = 1; i <= iLinhasFim; i++) { bRet = bRet && EnviarCMD('\n'.ToString()); }
                    }
                    // The cut runs only when every line and feed was written.
                    bRet = bRet && AcionarGuilhotina();
                }
                oLerXML = null;
            }
            return bRet;
        }
        private bool ImprimirTextoLivre(int iLinhas = 7)
        {
            bool bRet = false;
            string sText = string.Empty;
            string sLF = '\n'.ToString();

            if (this.asTexto != null)
            {
                bRet = true;
                for (int i = 0; i < this.asTexto.Length; i++)
                {
                    sText = this.asTexto[i];
                    // An entry equal to "<gui></gui>", in any case, cuts the paper mid-text
                    // instead of being printed. A null entry would throw here, and Executar would
                    // then report it through its catch.
                    if (sText.Equals("<gui></gui>", StringComparison.InvariantCultureIgnoreCase))
                    {
                        bRet = AcionarGuilhotina();
                    }
                    else
                    {
                        bRet = EnviarCMD(sText + sLF);
                    }
                    if (!bRet) { break; }
                }
                if (bRet)
                {
                    sText = String.Empty;
                    // Executar passes 7, giving seven blank feeds before the final cut.
                    for (int i = 1; i <= iLinhas; i++) { bRet = bRet && EnviarCMD(sLF); }
                }
                // A final cut follows even when the text already held a "<gui></gui>" entry.
                bRet = bRet && AcionarGuilhotina();
            }

            return bRet;
        }
        private bool StatusGaveta()
        {
            bool bRet = false;

            return bRet;
        }
    }
}
