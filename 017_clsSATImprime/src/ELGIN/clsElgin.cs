/*
 * Drives an Elgin receipt printer through a native DLL loaded at run time: Executar loads the
 * library, resolves entry points by name with GetProcAddress, turns them into the StdCall
 * delegates declared below, creates a printer handle for the i7 or i9 model, opens the port and
 * runs the action chosen by QualFuncao (open the drawer, read the drawer state, print a SAT
 * receipt from XML, or print free text). Every native call goes through a small wrapper that
 * passes the shared Printer handle, stores the raw return code in iRetImpressora and reports
 * success only when that code is 0. Lines to print sit in asTexto with formatting tags, which
 * ImprimirTextoLivre turns into alignment and attribute values, barcodes, QR codes and paper cuts.
 * Outcomes are reported through clsPublicas.AtualizarRetorno. The port is closed and the printer
 * handle destroyed at the end of each Executar, while the DLL stays loaded until Dispose or
 * finalization.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using clsSATImprime.Classes;

namespace clsSATImprime.ELGIN
{
    class clsElgin
    {
        #region ElginDLLSignatures

        /// <summary>
        /// StdCall signatures for exports of the Elgin DLL. None is bound by DllImport; each is
        /// obtained at run time by name from hModule and converted with
        /// Marshal.GetDelegateForFunctionPointer, so a signature here must match the export exactly
        /// or the call will corrupt the stack or arguments.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtCancelPrintDataInPageMode(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtCheckPrinterState(IntPtr point, int printerStatus);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtCutPaper(IntPtr point, int cutmode, int distance);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtDefineBufferedImage(IntPtr point, string imagepath);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtDefineDownloadedImage(IntPtr point, string imagepath, byte kc1, byte kc2);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate string PrtDefineDownloadedImageCompatible(IntPtr point, string imagepath);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtDefineNVImage(IntPtr point, string imagepath, byte kc1, byte kc2);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtDefineNVImageCompatible(IntPtr point, string imagepath, int imageCnt);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtFeedLine(IntPtr point, int nfeed);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtGetDrawerState(IntPtr point, ref int drawerStatus);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate long PrtGetState(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtOpenDrawer(IntPtr point, int pinmode, int ontime, int offtime);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPortClose(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPortOpenA(IntPtr point, string port);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPortOpenW(IntPtr point, string port);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPositionNextLabel(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintBarCodeA(IntPtr point, int bctype, string bcdata, int width, int height, int aligments, int hriposition);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintBufferedImage(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintDataInPageMode(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintDownloadedImage(IntPtr point, byte kc1, byte kc2);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintImageA(IntPtr point, string imagepath, int scalemode);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintNVImage(IntPtr point, byte kc1, byte kc2, int horizontal, int vertical);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintNVImageCompatible(IntPtr point, int imageNo, int scalemode);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintSymbolA(IntPtr point, int types, string bcdata, int errlevel, int width, int height, int aligments);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintTextA(IntPtr point, string text, int aligments, int attributes, int textsize);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrintTextW(IntPtr point, string text, int aligments, int attributes, int textsize);

        /// <summary>
        /// Creates the native printer object for a model name and writes its handle into point;
        /// every other call takes that handle as its first argument.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrinterCreatorA(ref IntPtr point, string name);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrinterDestroy(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtPrinterInitialize(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSelectPageMode(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSelectPrintDirectionInPageMode(IntPtr point, int direction);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSelectStandardMode(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetAbsolutePrintPosition(IntPtr point, int position);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetAbsoluteVerticalPrintPositionInPageMode(IntPtr point, int position);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetAlign(IntPtr point, int align);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetCharacterSet(IntPtr point, int characterset);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetPrintAndReturnStandardMode(IntPtr point);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetPrintAreaInPageMode(IntPtr point, int horizontal, int vertical, int width, int height);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetTextFont(IntPtr point, int font);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetTextLineSpace(IntPtr point, int Linespace);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int PrtSetTextPosition(IntPtr point, int position);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int hprt_printer_define_NV_image_compatible(IntPtr point, string imagepath, int imageCnt);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int hprt_printer_print_NV_image(IntPtr point, int imageNo, int scalemode);

        #endregion//ElginDLLSignatures
        #region variaveis

        /// <summary>
        /// Return code the DLL gives for success; every call wrapper compares against this value
        /// alone.
        /// </summary>
        private const int cstImpressoraOk = 0;// impressao com sucesso
        /// <summary>
        /// Only used in Executar, where a printer return of this value is reported as the success
        /// code instead.
        /// </summary>
        private const int cstImpressoraEr = 1; // houve erro
        private bool disposed = false;
        /// <summary>
        /// Cleared when the failure has already been reported (port not opened, unknown model, XML
        /// not read), so Executar does not add a second generic printer error on top.
        /// </summary>
        private bool bRetImpressora = true;
        /// <summary>
        /// Holds the raw return code of the most recent native call; the starting value stays in
        /// place until the first call is made.
        /// </summary>
        private int iRetImpressora = -999999;
        /// <summary>
        /// Module handle from LoadLibrary, shared by every entry point lookup; it is kept across
        /// Executar calls and released only in Dispose or the finalizer.
        /// </summary>
        public IntPtr hModule = IntPtr.Zero;
        private char[] cCmdImpZera = { (char)0x1b, (char)0x40, (char)0x1d, (char)0xf9, (char)0x20, (char)0x30 };
        private char[] cCmdAtivarBemaPos = { (char)0x1d, (char)0xf9, (char)0x20, (char)0x00, (char)0x1b, (char)0x74, (char)0x08 };
        private char[] cCmdAlinhadoEsquerda = { (char)27, (char)97, (char)48 };
        private char[] cCmdAlinhadoCentro = { (char)27, (char)97, (char)49 };
        private char[] cCmdAlinhadoDireita = { (char)27, (char)97, (char)50 };
        private char[] cCmdEspacoLinha = { (char)27, (char)51, (char)14 };
        /// <summary>
        /// Column count for normal text, passed to clsLerXML and used to right align text split by
        /// the ajustar tag.
        /// </summary>
        private int iColunas = 50;
        /// <summary>
        /// Column count for compressed text, used by clsLerXML, by the ajustar tag on compressed
        /// lines and as the width for the replicate tag.
        /// </summary>
        private int iColunasComprimidos = 63;

        /// <summary>
        /// Lines to print, each possibly carrying formatting tags; set by the caller for free text
        /// or replaced by ImprimirDanfeSAT with the lines read from the XML, and left in place
        /// after printing.
        /// </summary>
        public string[] asTexto;

        #endregion//variaveis
        #region propriedades
        /// <summary>Assinatura do qrcode da venda</summary>
        public string assinaturaQRCODEVenda { get; set; }
        /// <summary>Chave do Cupom de Venda</summary>
        public string ChavedeAcesso { get; set; }
        public string Codigo { get { return clsRetorno.Codigo; } }
        public string DLLName { get; set; }

        /// <summary>Preenchido de Acordo com a Tabela Para MODELO</summary>
        public clsPublicas.eTipoImpressora Impressora { get; set; }
        public clsPublicas.eQualFuncao QualFuncao { get; set; }
        public string Mensagem { get { return clsRetorno.Mensagem; } }
        public string Porta { get; set; }
        public string PortaCfg { get; set; }
        /// <summary>Objeto da Impressora Carregada</summary>
        public IntPtr Printer { get; set; }
        public string QrCode { get; set; }
        public string RetornoImpressora { get; set; }
        public int tpAcionarGuilhotina { get; set; }
        /// <summary>Alguns Extratos (XML) Possuem esta Tag Principal (Para SAT-NFC-CF-E). Se não houver fica em Branco. Para *ElginI9* [1] Homologação / [2] Produção (Existe em todos os XML Chegando a ser Homologação)</summary>
        public string tpAmb { get; set; }
        /// <summary>*SAT-NFC-CF-E*: [null] para Nenhuma Seleção, [0] Cupon de Venda ou [1] Cupon de Cancelamento. | *ELGIN*: [1] Normal, [2] HomOLOGACAO, [3] Simplificado</summary>
        public string tpExtrato { get; set; }
        public clsPublicas.eTamanho Tamanho { get; set; }
        /// <summary>0 = Cupom Vazio, DEFAULT = 0 | 1 = Cupom Cheio, DEFAULT = 1 | 2 = Quebrar a Linha, DEFAULT = 2</summary>
        public string TipoTextoLivre { get; set; }
        public string Xml { get; set; }
        public string XmlFile { get; set; }
        /// <summary>(C) Cancelamento (V)Venda</summary>
        public char XmlTipo { get; set; }
        #endregion//propriedades
        #region Metodos
        #region Construtores

        /// <summary>
        /// Builds the DLL path and sets defaults. The DLL is looked for first in the 32 bit system
        /// folder, then in the system directory, and otherwise the bare file name is kept, which
        /// CarregarBiblioteca then checks relative to the current directory.
        /// </summary>
        public clsElgin()
        {
            // Records a starting status so a caller that reads the result before any Executar sees
            // a creation entry rather than an older result.
            clsPublicas.AtualizarRetorno("-1", "Create Elgin", "");
            if (File.Exists(@"C:\debug_apagar.txt")) { File.Delete(@"C:\debug_apagar.txt"); }
            if (File.Exists("debug_elgin_apagar.txt")) { File.Delete("debug_elgin_apagar.txt"); }
            DLLName = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86);
            DLLName = Path.Combine(DLLName, "ELGIN(MD5).dll");
            if (!File.Exists(DLLName))
            {
                DLLName = Path.Combine(Environment.SystemDirectory, "ELGIN(MD5).dll");
                if (!File.Exists(DLLName))
                {
                    DLLName = "ELGIN(MD5).dll";
                }
            }

            // Cut mode passed to the cut command by AcionarGuilhotina; free text defaults to
            // TipoTextoLivre "1" and the XML type defaults to a sale receipt.
            tpAcionarGuilhotina = 1;
            TipoTextoLivre = "1";
            XmlTipo = 'V';
            RetornoImpressora = string.Empty;
        }

        /// <summary>
        /// Releases the module handle if Dispose was never called; the handle is zeroed first, so
        /// the Dispose(false) that follows finds nothing left to free.
        /// </summary>
        ~clsElgin()
        {
            if (hModule != IntPtr.Zero)
            {
                cppInterop.FreeLibrary(hModule);
            }
            hModule = IntPtr.Zero;
            Dispose(false);
        }

        #endregion//Construtores
        #region Dispose

        /// <summary>
        /// Frees the DLL and suppresses the finalizer so FreeLibrary is not called a second time.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Guarded by disposed so repeated calls free the module at most once; the disposing flag
        /// does not change what is released, since the only resource is the native module handle.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
            {
                return;
            }
            if (hModule != IntPtr.Zero)
            {
                cppInterop.FreeLibrary(hModule);
                hModule = IntPtr.Zero;
            }
            disposed = true;
        }

        #endregion//Dispose
        #region Funcoes

        /// <summary>
        /// Runs one full printer session: load the DLL, resolve the creator, port open and port
        /// close entry points, normalise Porta, create the model object, open the port, run the
        /// requested function, report the outcome and always clean up in finally. Any step that
        /// fails before the port opens leaves the return value false; a failed library load or
        /// missing entry point is reported by CarregarBiblioteca or IniciarMetodo and nothing
        /// further is attempted.
        /// </summary>
        public bool Executar()
        {
            bool bRetorno = false;
            bool bFechar = false;
            // Model name passed to the creator; i9 unless the selected printer is ElginI7.
            string sMod = "i9";
            IntPtr iPrtPrinterCreatorA = IntPtr.Zero;
            IntPtr iPrtPortOpenA = IntPtr.Zero;
            IntPtr iPrtPortClose = IntPtr.Zero;

            // Sets bRetImpressora back to true so a flag cleared by an earlier call on the same
            // instance does not suppress this call's error message.
            clsPublicas.AtualizarRetorno("-1", "ELGIN.Imprimir (%1)", "INICIO");
            bRetImpressora = true;

            try
            {
                if (CarregarBiblioteca())
                {
                    if (IniciarMetodo(ref iPrtPrinterCreatorA, "PrtPrinterCreatorA"))
                    {
                        if (IniciarMetodo(ref iPrtPortOpenA, "PrtPortOpenA"))
                        {
                            if (IniciarMetodo(ref iPrtPortClose, "PrtPortClose"))
                            {
                                // An empty Porta or any casing of "usb" becomes "USB"; everything
                                // else is treated as a serial port and rebuilt with the baud rate
                                // from PortaCfg.
                                if (string.IsNullOrEmpty(Porta) || Porta.Equals("usb", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    Porta = "USB";
                                }
                                else
                                {
                                    // Anything from a comma on (an earlier call's baud suffix) is
                                    // dropped and every "COM" in the text is removed, then the
                                    // prefix is added back, so "com3" and "3" both become "COM3".
                                    // Example: PortaCfg "9600" gives "COM3,BAUDRATE_9600".
                                    // PortaCfg must not be null for a serial port.
                                    Porta = Porta.Split(',')[0].ToUpper().Replace("COM", "");
                                    Porta = "COM" + Porta + ",BAUDRATE_" + PortaCfg.Trim();
                                }

                                switch (Impressora)
                                {
                                    case clsPublicas.eTipoImpressora.ElginI7:
                                    case clsPublicas.eTipoImpressora.ElginI9:
                                        {
                                            if (Impressora == clsPublicas.eTipoImpressora.ElginI7)
                                            {
                                                sMod = "i7";
                                            }

                                            // The creator's return code is not checked here; if it
                                            // fails, Printer stays zero and the following port
                                            // open is what reports the error.
                                            ConfigurarModelo(iPrtPrinterCreatorA, sMod);//CONFIGURAR O MODELO QUE SERÁ UTILIZADO PARA COMUNICAÇÃO
                                            if (AbrirPorta(iPrtPortOpenA))
                                            {
                                                // Marks that the port must be closed in finally; it
                                                // is set only after a successful open, so a failed
                                                // open is never followed by a close.
                                                bFechar = true;

                                                switch (QualFuncao)
                                                {
                                                    case clsPublicas.eQualFuncao.AcionarGaveta:
                                                        {
                                                            bRetorno = AcionarGaveta(); break;
                                                        }
                                                    case clsPublicas.eQualFuncao.DanfeSAT:
                                                        {
                                                            // XmlFile takes priority over Xml when both are set;
                                                            // either is passed on as the XML source.
                                                            bRetorno = ImprimirDanfeSAT(XmlTipo, (!string.IsNullOrEmpty(XmlFile) ? XmlFile : Xml)); break;
                                                        }
                                                    case clsPublicas.eQualFuncao.StatusGaveta:
                                                        {
                                                            bRetorno = StatusGaveta(); break;
                                                        }
                                                    case clsPublicas.eQualFuncao.TextoLivre:
                                                        {
                                                            // With no lines to print the call still counts as
                                                            // success. Free text appends a line break to every
                                                            // line and feeds two blank lines before the cut.
                                                            if (asTexto != null)
                                                            {
                                                                bRetorno = ImprimirTextoLivre(2, true);
                                                            }
                                                            else
                                                            {
                                                                bRetorno = true;
                                                            }
                                                            break;
                                                        }
                                                }
                                            }
                                            else
                                            {
                                                bRetImpressora = false;
                                                // iRetImpressora here holds the code returned by the
                                                // port open call.
                                                clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), "Erro no Canal de Comunicacao Com a Impressora", "");
                                            }

                                            // A false result with bRetImpressora still true means
                                            // a native call failed and nothing was reported yet,
                                            // including a QualFuncao value that no case handles.
                                            if (!bRetorno)
                                            {
                                                if (bRetImpressora)
                                                {
                                                    // A printer code equal to cstImpressoraEr is
                                                    // reported as "0"; any other code goes through as
                                                    // is. Example: a last return of 1 is logged as "0",
                                                    // while -3 is logged as "-3".
                                                    clsPublicas.AtualizarRetorno((iRetImpressora == cstImpressoraEr ? cstImpressoraOk : iRetImpressora).ToString(), "Erro Retornado Pela Impressora", "");
                                                }
                                            }
                                            else
                                            {
                                                // Code "1" is what callers receive for a successful
                                                // command.
                                                clsPublicas.AtualizarRetorno("1", "Comando Executado com Sucesso", "");
                                            }


                                            break;
                                        }
                                    default:
                                        {
                                            // Models other than i7 and i9 are rejected with their
                                            // own code, and the flag stops the generic printer
                                            // error from being added.
                                            bRetImpressora = false;
                                            clsPublicas.AtualizarRetorno("-500005", "Impressora: Em Desenvolvimento", "");
                                            break;
                                        }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The message is padded and cut to at most 200 characters before being stored; a
                // short message comes back unchanged after Trim.
                clsPublicas.AtualizarRetorno("999999", "ELGIN.Imprimir: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }
            finally
            {
                // The handle is copied first because FecharPorta sets this.Printer to zero, and
                // the copy is still needed to destroy the native printer object afterwards.
                IntPtr pPrinter = this.Printer;
                if (bFechar)
                {
                    FecharPorta(iPrtPortClose);
                }

                // Destroying needs both a handle and a loaded module; the entry point is looked up
                // here directly so cleanup does not depend on IniciarMetodo or add its error
                // message.
                if (pPrinter != IntPtr.Zero && hModule != IntPtr.Zero)
                {
                    IntPtr iPrtPrinterDestroy = cppInterop.GetProcAddress(hModule, "PrtPrinterDestroy");
                    if (iPrtPrinterDestroy != IntPtr.Zero)
                    {
                        PrtPrinterDestroy oDestroy = (PrtPrinterDestroy)Marshal.GetDelegateForFunctionPointer(iPrtPrinterDestroy, typeof(PrtPrinterDestroy));
                        oDestroy(pPrinter);
                    }
                    this.Printer = IntPtr.Zero;
                }

                iPrtPrinterCreatorA = IntPtr.Zero;
                iPrtPortOpenA = IntPtr.Zero;
                iPrtPortClose = IntPtr.Zero;

            }
            return bRetorno;
        }

        /// <summary>
        /// Opens the port text built in Executar on the current Printer handle; the return code is
        /// kept in iRetImpressora so Executar can report it on failure.
        /// </summary>
        private bool AbrirPorta(IntPtr ipMetodo)
        {
            PrtPortOpenA oCall = (PrtPortOpenA)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPortOpenA));
            iRetImpressora = oCall(this.Printer, this.Porta);

            return (iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Fires the drawer with pin mode 0 and on and off times of 100. Any exception is swallowed
        /// and gives false, so the only detail left for Executar is the last code in
        /// iRetImpressora.
        /// </summary>
        private bool AcionarGaveta()
        {
            IntPtr iPrtOpenDrawer = IntPtr.Zero;
            bool bRetorno = false;
            try
            {
                if (IniciarMetodo(ref iPrtOpenDrawer, "PrtOpenDrawer"))
                {
                    bRetorno = callPrtOpenDrawer(iPrtOpenDrawer, 0, 100, 100);
                }
            }
            catch (System.Exception)
            {
            }
            return bRetorno;
        }

        /// <summary>
        /// Cuts the paper with the mode held in tpAcionarGuilhotina and a distance of 4; the result
        /// replaces iRetImpressora like any other call.
        /// </summary>
        private bool AcionarGuilhotina(IntPtr ipMetodo)
        {
            return callPrtCutPaper(ipMetodo, this.tpAcionarGuilhotina, 4);
        }

        /// <summary>
        /// Each call wrapper below follows the same pattern: build a delegate from the entry point,
        /// call it with this.Printer, store the raw code in iRetImpressora and return true only for
        /// 0. The pointer must come from IniciarMetodo on the current module; a zero pointer makes
        /// the conversion throw.
        /// </summary>
        private bool callPrtCancelPrintDataInPageMode(IntPtr ipMetodo)
        {
            PrtCancelPrintDataInPageMode oCall = (PrtCancelPrintDataInPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtCancelPrintDataInPageMode));
            this.iRetImpressora = oCall(this.Printer);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtCutPaper(IntPtr ipMetodo, int cutmode, int distance)
        {
            PrtCutPaper oCall = (PrtCutPaper)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtCutPaper));
            this.iRetImpressora = oCall(this.Printer, cutmode, distance);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtGetDrawerState(IntPtr ipMetodo, ref int drawerStatus)
        {
            PrtGetDrawerState oCall = (PrtGetDrawerState)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtGetDrawerState));
            // Preloaded with -1 so the caller sees -1 if the DLL does not write a state.
            drawerStatus = -1;
            this.iRetImpressora = oCall(this.Printer, ref drawerStatus);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtOpenDrawer(IntPtr ipMetodo, int pinmode, int ontime, int offtime)
        {
            PrtOpenDrawer oCall = (PrtOpenDrawer)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtOpenDrawer));
            this.iRetImpressora = oCall(this.Printer, pinmode, ontime, offtime);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtPrintBarCodeA(IntPtr ipMetodo, int bctype, string bcdata, int width, int height, int aligments, int hriposition)
        {
            PrtPrintBarCodeA oCall = (PrtPrintBarCodeA)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrintBarCodeA));
            this.iRetImpressora = oCall(this.Printer, bctype, bcdata, width, height, aligments, hriposition);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtPrintDataInPageMode(IntPtr ipMetodo)
        {
            PrtPrintDataInPageMode oCall = (PrtPrintDataInPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrintDataInPageMode));
            this.iRetImpressora = oCall(this.Printer);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtPrintNVImageCompatible(IntPtr ipMetodo, int imageNo, int scalemode)
        {
            PrtPrintNVImageCompatible oCall = (PrtPrintNVImageCompatible)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrintNVImageCompatible));
            this.iRetImpressora = oCall(this.Printer, imageNo, scalemode);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtPrintSymbolA(IntPtr ipMetodo, int types, string bcdata, int errlevel, int width, int height, int aligments)
        {
            PrtPrintSymbolA oCall = (PrtPrintSymbolA)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrintSymbolA));
            this.iRetImpressora = oCall(this.Printer, types, bcdata, errlevel, width, height, aligments);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Only the ANSI text export is bound here, although callers pass any string to it.
        /// </summary>
        private bool callPrtPrintText(IntPtr ipMetodo, string text, int aligments, int attributes, int textsize)
        {
            PrtPrintTextA oCall = (PrtPrintTextA)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrintTextA));
            this.iRetImpressora = oCall(this.Printer, text, aligments, attributes, textsize);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtPrinterInitialize(IntPtr ipMetodo)
        {
            PrtPrinterInitialize oCall = (PrtPrinterInitialize)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrinterInitialize));
            this.iRetImpressora = oCall(this.Printer);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSetAbsolutePrintPosition(IntPtr ipMetodo, int position)
        {
            PrtSetAbsolutePrintPosition oCall = (PrtSetAbsolutePrintPosition)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSetAbsolutePrintPosition));
            this.iRetImpressora = oCall(this.Printer, position);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSetAbsoluteVerticalPrintPositionInPageMode(IntPtr ipMetodo, int position)
        {
            PrtSetAbsoluteVerticalPrintPositionInPageMode oCall = (PrtSetAbsoluteVerticalPrintPositionInPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSetAbsoluteVerticalPrintPositionInPageMode));
            this.iRetImpressora = oCall(this.Printer, position);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSetCharacterSet(IntPtr ipMetodo, int characterset)
        {
            PrtSetCharacterSet oCall = (PrtSetCharacterSet)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSetCharacterSet));
            this.iRetImpressora = oCall(this.Printer, characterset);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSetPrintAreaInPageMode(IntPtr ipMetodo, int horizontal, int vertical, int width, int height)
        {
            PrtSetPrintAreaInPageMode oCall = (PrtSetPrintAreaInPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSetPrintAreaInPageMode));
            this.iRetImpressora = oCall(this.Printer, horizontal, vertical, width, height);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSetTextFont(IntPtr ipMetodo, int font)
        {
            PrtSetTextFont oCall = (PrtSetTextFont)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSetTextFont));
            this.iRetImpressora = oCall(this.Printer, font);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSelectPageMode(IntPtr ipMetodo)
        {
            PrtSelectPageMode oCall = (PrtSelectPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSelectPageMode));
            this.iRetImpressora = oCall(this.Printer);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSelectPrintDirectionInPageMode(IntPtr ipMetodo, int direction)
        {
            PrtSelectPrintDirectionInPageMode oCall = (PrtSelectPrintDirectionInPageMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSelectPrintDirectionInPageMode));
            this.iRetImpressora = oCall(this.Printer, direction);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        private bool callPrtSelectStandardMode(IntPtr ipMetodo)
        {
            PrtSelectStandardMode oCall = (PrtSelectStandardMode)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtSelectStandardMode));
            this.iRetImpressora = oCall(this.Printer);
            return (this.iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Loads the DLL only when the file exists and no module is loaded yet, so later Executar
        /// calls reuse the same handle. A missing file or a failed load both end with hModule zero
        /// and one error entry naming the path.
        /// </summary>
        private bool CarregarBiblioteca()
        {
            if (File.Exists(DLLName))
            {
                if (hModule == IntPtr.Zero)
                {
                    hModule = cppInterop.LoadLibrary(DLLName);
                }
            }

            if (hModule == IntPtr.Zero) { clsPublicas.AtualizarRetorno("999999", "Erro ao Carregar DLL. Verifique [%1]", DLLName); }

            return (hModule != IntPtr.Zero);
        }

        /// <summary>
        /// The handle written by the creator is stored in Printer even when the return code is an
        /// error, so Printer may be zero or partly set up after a failure.
        /// </summary>
        private bool ConfigurarModelo(IntPtr ipMetodo, string sModelo)
        {
            PrtPrinterCreatorA oCall = (PrtPrinterCreatorA)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPrinterCreatorA));
            IntPtr sPrinter = IntPtr.Zero;
            this.iRetImpressora = oCall(ref sPrinter, sModelo);
            this.Printer = sPrinter;
            return (this.iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Clears Printer after closing, so callers that still need the handle must read it before
        /// this call, as Executar does.
        /// </summary>
        private bool FecharPorta(IntPtr ipMetodo)
        {
            PrtPortClose oCall = (PrtPortClose)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(PrtPortClose));
            this.iRetImpressora = oCall(this.Printer);
            this.Printer = IntPtr.Zero;
            return (this.iRetImpressora == cstImpressoraOk);
        }

        /// <summary>
        /// Accepts only 'V' and 'C'; any other type returns false without clearing bRetImpressora,
        /// so Executar reports it as a printer error. The XML is turned into tagged lines by
        /// clsLerXML using this class's column counts and tpExtrato, and those lines are printed
        /// with one feed line and no line break added to every line.
        /// </summary>
        private bool ImprimirDanfeSAT(char cFuncao, string sStr)
        {
            bool bRetorno = false;
            if (cFuncao == 'V' || cFuncao == 'C')
            {
                clsLerXML oLerXml = new clsLerXML();
                oLerXml.ColunasComprimido = this.iColunasComprimidos;
                oLerXml.ColunasNormal = this.iColunas;
                oLerXml.XmlFile = sStr;
                oLerXml.tpExtrato = tpExtrato;

                if (oLerXml.Ler() == true)
                {
                    this.asTexto = oLerXml.asTexto;
                    bRetorno = this.ImprimirTextoLivre(1, false);
                }
                else
                {
                    // A failed read is marked as already handled so Executar adds no printer error
                    // on top of it.
                    this.bRetImpressora = false;
                }
                oLerXml = null;
            }

            return bRetorno;
        }

        /// <summary>
        /// Prints asTexto line by line and returns true only when every counted call succeeds. All
        /// sixteen entry points must resolve before anything is sent; if one is missing nothing
        /// prints and the result is false. iLinhas is the number of blank lines fed before the
        /// final cut and bNewLineInAll adds a line break after every line.
        /// </summary>
        private bool ImprimirTextoLivre(int iLinhas = 7, bool bNewLineInAll = false)
        {
            IntPtr iPrtPrinterInitialize = IntPtr.Zero;
            IntPtr iPrtSelectPageMode = IntPtr.Zero;
            IntPtr iPrtSetPrintAreaInPageMode = IntPtr.Zero;
            IntPtr iPrtCancelPrintDataInPageMode = IntPtr.Zero;
            IntPtr iPrtSelectPrintDirectionInPageMode = IntPtr.Zero;
            IntPtr iPrtSetCharacterSet = IntPtr.Zero;
            IntPtr iPrtPrintNVImageCompatible = IntPtr.Zero;
            IntPtr iPrtSetAbsolutePrintPosition = IntPtr.Zero;
            IntPtr iPrtSetAbsoluteVerticalPrintPositionInPageMode = IntPtr.Zero;
            IntPtr iPrtSetTextFont = IntPtr.Zero;
            IntPtr iPrtPrintTextA = IntPtr.Zero;
            IntPtr iPrtCutPaper = IntPtr.Zero;
            IntPtr iPrtPrintDataInPageMode = IntPtr.Zero;
            IntPtr iPrtSelectStandardMode = IntPtr.Zero;
            IntPtr iPrtPrintSymbolA = IntPtr.Zero;
            IntPtr iPrtPrintBarCodeA = IntPtr.Zero;
            bool bRetorno = false;
            string[] sTmp;
            string sTexto = string.Empty;
            string sTextoFinal = string.Empty;
            // Text settings shared by all lines: index 0 is the alignment, 1 the attributes and 2
            // the size passed to the text call. They carry over from one line to the next until a
            // line with the TAGi_n tag resets them.
            int[] iTamTexto = { 0, 1, 0, 0, 0 };
            int iColunas = 0;

            if (this.asTexto != null)
            {
                if (this.IniciarMetodo(ref iPrtPrinterInitialize, "PrtPrinterInitialize") &&
                    this.IniciarMetodo(ref iPrtSelectPageMode, "PrtSelectPageMode") &&
                    this.IniciarMetodo(ref iPrtSetPrintAreaInPageMode, "PrtSetPrintAreaInPageMode") &&
                    this.IniciarMetodo(ref iPrtCancelPrintDataInPageMode, "PrtCancelPrintDataInPageMode") &&
                    this.IniciarMetodo(ref iPrtSelectPrintDirectionInPageMode, "PrtSelectPrintDirectionInPageMode") &&
                    this.IniciarMetodo(ref iPrtSetCharacterSet, "PrtSetCharacterSet") &&
                    this.IniciarMetodo(ref iPrtPrintNVImageCompatible, "PrtPrintNVImageCompatible") &&
                    this.IniciarMetodo(ref iPrtSetAbsolutePrintPosition, "PrtSetAbsolutePrintPosition") &&
                    this.IniciarMetodo(ref iPrtSetAbsoluteVerticalPrintPositionInPageMode, "PrtSetAbsoluteVerticalPrintPositionInPageMode") &&
                    this.IniciarMetodo(ref iPrtSetTextFont, "PrtSetTextFont") &&
                    this.IniciarMetodo(ref iPrtPrintTextA, "PrtPrintTextA") &&
                    this.IniciarMetodo(ref iPrtCutPaper, "PrtCutPaper") &&
                    this.IniciarMetodo(ref iPrtPrintDataInPageMode, "PrtPrintDataInPageMode") &&
                    this.IniciarMetodo(ref iPrtSelectStandardMode, "PrtSelectStandardMode") &&
                    this.IniciarMetodo(ref iPrtPrintSymbolA, "PrtPrintSymbolA") &&
                    this.IniciarMetodo(ref iPrtPrintBarCodeA, "PrtPrintBarCodeA"))
                {
                    // Setup sequence: initialise, enter page mode with a 960 by 180 area, clear
                    // pending page data, set direction 0 and character set 1252, print stored
                    // image 1, return to standard mode and initialise again. Return codes of these
                    // calls are not checked; bRetorno starts as true only after them.
                    this.callPrtPrinterInitialize(iPrtPrinterInitialize);
                    this.callPrtSelectPageMode(iPrtSelectPageMode);
                    this.callPrtSetPrintAreaInPageMode(iPrtSetPrintAreaInPageMode, 0, 0, 960, 180);
                    this.callPrtCancelPrintDataInPageMode(iPrtCancelPrintDataInPageMode);
                    this.callPrtSelectPrintDirectionInPageMode(iPrtSelectPrintDirectionInPageMode, 0);
                    this.callPrtSetCharacterSet(iPrtSetCharacterSet, 1252);
                    this.callPrtPrintNVImageCompatible(iPrtPrintNVImageCompatible, 1, 0);
                    this.callPrtSelectStandardMode(iPrtSelectStandardMode);
                    this.callPrtPrinterInitialize(iPrtPrinterInitialize);//RESETAR IMPRESSORA

                    bRetorno = true;

                    this.callPrtSetTextFont(iPrtSetTextFont, 0);//FONTE PARA IMPRIMIR DANFSE
                    for (int i = 0; i < this.asTexto.Length; i++)
                    {
                        sTexto = this.asTexto[i];
                        sTextoFinal = clsPublicas.RemoverTodasTags(sTexto);

                        // TAGi_n resets alignment and attributes to the defaults before the other
                        // tags on the same line are applied.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_n))
                        {
                            iTamTexto[0] = 0;
                            iTamTexto[1] = 1;
                            iTamTexto[2] = 0;
                            iTamTexto[3] = 0;
                            iTamTexto[4] = 0;
                        }

                        // Attribute tags are checked in a fixed order and a later match wins: a
                        // line with both TAGi_i and TAGi_e gets 2, and TAGi_b, checked last,
                        // overrides them all with 3.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_c))
                        {
                            iTamTexto[1] = 1;
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_fe))
                        {
                            iTamTexto[1] = 0;
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_i))
                        {
                            iTamTexto[1] = 3;
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_s))
                        {
                            iTamTexto[1] = 4;
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_e))
                        {
                            iTamTexto[1] = 2;
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_b))
                        {
                            iTamTexto[1] = 3;
                        }

                        // Alignment tags form one chain: TAGi_ae wins over TAGi_ad, which wins
                        // over TAGi_ce; a line with none keeps the previous line's alignment.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ae))
                        {
                            iTamTexto[0] = 0;
                        }
                        else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ad))
                        {
                            iTamTexto[0] = 2;
                        }
                        else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ce))
                        {
                            iTamTexto[0] = 1;
                        }

                        // Uses only the first character of the stripped text and passes it with an
                        // empty string and the compressed column count to clsPublicas.PadCenter; a
                        // line with this tag and no text throws IndexOutOfRangeException, which
                        // the catch in Executar reports.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_replicate))
                        {
                            sTextoFinal = clsPublicas.PadCenter(string.Empty, this.iColunasComprimidos, sTextoFinal[0]);
                        }

                        // Text split on "|" is spread across the line so the right part ends at
                        // the last column. Example: "TOTAL|10,00" on a normal line pads "TOTAL" to
                        // 50 - 5 = 45 characters, giving 50 in all. A right part longer than the
                        // column count makes PadRight throw, and a left part that is too long is
                        // not cut. Parts after the second are dropped.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_ajustar))
                        {
                            sTmp = sTextoFinal.Split('|');

                            if (sTmp.Length > 1)
                            {
                                // Compressed lines use 63 columns and the rest use 50.
                                if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_c))
                                {
                                    iColunas = this.iColunasComprimidos;
                                }
                                else
                                {
                                    iColunas = this.iColunas;
                                }

                                sTextoFinal = sTmp[1];
                                sTextoFinal = sTmp[0].PadRight(iColunas - sTextoFinal.Length, ' ') + sTextoFinal;
                            }
                        }

                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_l))
                        {
                            sTextoFinal = sTextoFinal + Environment.NewLine;
                        }

                        // Buffered page data is flushed first so the barcode follows the text
                        // already sent; that flush result is not checked. The text is sent with a
                        // "{C" prefix and type 73, width 2, height 100, alignment 1 and position
                        // 0, and then cleared so it is not printed again as plain text.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_code128))
                        {
                            this.callPrtPrintDataInPageMode(iPrtPrintDataInPageMode);
                            bRetorno = (bRetorno && this.callPrtPrintBarCodeA(iPrtPrintBarCodeA, 73, ("{C" + sTextoFinal), 2, 100, 1, 0));
                            sTextoFinal = string.Empty;
                        }
                        else if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_qrcode))
                        {
                            bRetorno = (bRetorno && this.callPrtPrintDataInPageMode(iPrtPrintDataInPageMode));
                            this.callPrtSelectPageMode(iPrtSelectPageMode);
                            this.callPrtSetPrintAreaInPageMode(iPrtSetPrintAreaInPageMode, 0, 0, 960, 800);
                            this.callPrtCancelPrintDataInPageMode(iPrtCancelPrintDataInPageMode);
                            this.callPrtSelectPrintDirectionInPageMode(iPrtSelectPrintDirectionInPageMode, 0);
                            this.callPrtSetCharacterSet(iPrtSetCharacterSet, 1252);
                            this.callPrtSetAbsolutePrintPosition(iPrtSetAbsolutePrintPosition, 175);
                            this.callPrtSetAbsoluteVerticalPrintPositionInPageMode(iPrtSetAbsoluteVerticalPrintPositionInPageMode, 175);
                            // This assignment replaces bRetorno with the symbol result, so the
                            // result of the flush just before it is not carried forward.
                            bRetorno = this.callPrtPrintSymbolA(iPrtPrintSymbolA, 103, sTextoFinal, 48, 3, 0, 0);
                            this.callPrtSetAbsolutePrintPosition(iPrtSetAbsolutePrintPosition, 140);
                            this.callPrtSetAbsoluteVerticalPrintPositionInPageMode(iPrtSetAbsoluteVerticalPrintPositionInPageMode, 0);
                            sTextoFinal = string.Empty;
                            bRetorno = (bRetorno && this.callPrtPrintDataInPageMode(iPrtPrintDataInPageMode));
                            this.callPrtSelectStandardMode(iPrtSelectStandardMode);
                        }

                        // Applied after barcode and QR handling, so with bNewLineInAll a line that
                        // held a code still sends a line break on its own.
                        if (bNewLineInAll)
                        {
                            sTextoFinal = sTextoFinal + Environment.NewLine;
                        }

                        if (!string.IsNullOrEmpty(sTextoFinal))//CHAMAR FUNÇÃO DE IMPRESSÃO DE TEXTO SO QDO TIVER COISA PRA IMPRIMIR
                        {
                            // The text result is combined with bRetorno, so an earlier failure on
                            // this line is kept and the text is not sent.
                            bRetorno = bRetorno && this.callPrtPrintText(iPrtPrintTextA, sTextoFinal, iTamTexto[0], iTamTexto[1], iTamTexto[2]);
                        }

                        // A cut requested by a line replaces bRetorno with the cut result, so a
                        // cut that succeeds after a failed text call lets the loop continue.
                        if (clsPublicas.ContemTAG(sTexto, clsPublicas.eTAGTXT.TAGi_gui))
                        {
                            bRetorno = this.AcionarGuilhotina(iPrtCutPaper);
                        }

                        // Stops at the first failed line; the remaining lines are not sent and the
                        // final flush, feed and cut are skipped because bRetorno stays false.
                        if (!bRetorno)
                        {
                            break;
                        }
                    }

                    // Prints anything still buffered in page mode before the feed lines.
                    bRetorno = bRetorno && this.callPrtPrintDataInPageMode(iPrtPrintDataInPageMode);

                    if (bRetorno)
                    {
                        sTextoFinal = string.Empty;
                        // Builds iLinhas line breaks; iLinhas of 0 or less leaves the text empty
                        // and no feed is sent. Example: iLinhas 2 sends two line breaks with
                        // alignment 0, attribute 1 and size 0.
                        for (int i = 1; i <= iLinhas; i++)
                        {
                            sTextoFinal = sTextoFinal + Environment.NewLine;
                        }
                        if (sTextoFinal != string.Empty)
                        {
                            bRetorno = bRetorno && this.callPrtPrintText(iPrtPrintTextA, sTextoFinal, 0, 1, 0);
                        }
                    }

                    // The closing cut runs only if everything before it succeeded.
                    bRetorno = bRetorno && this.AcionarGuilhotina(iPrtCutPaper);
                }
            }
            return bRetorno;
        }

        /// <summary>
        /// Looks up an export by its exact name in the loaded module. With no module loaded it
        /// returns false without adding an error entry; a missing export is reported with code
        /// 888888 and the method name.
        /// </summary>
        private bool IniciarMetodo(ref IntPtr intPtr, string sMetodos)
        {
            bool bRetorno = false;

            try
            {
                if (hModule != IntPtr.Zero)
                {
                    intPtr = cppInterop.GetProcAddress(hModule, sMetodos);
                    bRetorno = (intPtr != IntPtr.Zero);
                    if (!bRetorno) { clsPublicas.AtualizarRetorno("888888", "Metodo Nao Localizado. Verifique [%1]", sMetodos); }
                }
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno("999999", "INICIARMETODO_ELGIN: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }

            return bRetorno;
        }

        /// <summary>
        /// Reads the drawer state into RetornoImpressora as a number in text form. The local
        /// pointer holds the PrtGetDrawerState entry point; on failure or exception
        /// RetornoImpressora keeps its earlier value and false is returned.
        /// </summary>
        private bool StatusGaveta()
        {
            IntPtr iPrtOpenDrawer = IntPtr.Zero;
            bool bRetorno = false;
            int iRetorno = -1;

            try
            {
                if (IniciarMetodo(ref iPrtOpenDrawer, "PrtGetDrawerState"))
                {
                    bRetorno = callPrtGetDrawerState(iPrtOpenDrawer, ref iRetorno);
                }
                if (bRetorno)
                {
                    this.RetornoImpressora = iRetorno.ToString();
                }
            }
            catch (System.Exception)
            {
            }
            return bRetorno;
        }
        #endregion//Funcoes
        #endregion//Metodos
    }

}
