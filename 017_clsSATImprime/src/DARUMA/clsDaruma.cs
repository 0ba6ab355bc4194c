/*
 * Drives a Daruma printer through a native library loaded at run time. The DLL is loaded by path
 * into hModule, each export is looked up by name, wrapped in a matching StdCall delegate and then
 * invoked. Callers set Impressora, QualFuncao and the data properties, call Executar, then read
 * Codigo and Mensagem. Those come from the static clsRetorno, so they show the last result written
 * by any instance. Every native wrapper stores its raw return in iRetImpressora, which Executar
 * maps to text through SS_TratarRetornoDUAL on failure. The library stays loaded across calls
 * until Dispose() frees it.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using clsSATImprime.Classes;

namespace clsSATImprime.DARUMA
{
    /// <summary>
    /// Classe responsavel por toda integracao com Impressora DARUMA
    /// </summary>
    class clsDaruma
    {
        #region VARIAVEIS,DELEGATES E CONSTANTES INTERNAS

        // Delegates
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int rStatusGaveta_DUAL_DarumaFramework(ref int iStatus);
        /// <summary>
        /// Each delegate's signature must match the export of the same name, because the pointer
        /// from GetProcAddress is cast to it with no check; a mismatch is not detected when the
        /// delegate is created.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int iAcionarGaveta_DUAL_DarumaFramework();

        // Modelo SAT
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int iImprimirCFe_SAT_Daruma(string pszPathXmlSAT, string pszTipo);
        
        // Geral
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int iImprimirTexto_DUAL_DarumaFramework(string stTexto, int iTam);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int eDefinirProduto_Daruma(string Produto);
        /// <summary>
        /// Takes a backslash-separated key path and its new value, the form in which
        /// GravarDadosImpressora passes them.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate int regAlterarValor_Daruma(string pszPathChave, string pszValor);

        // constantes
        private const int cstImpressoraOk = 1;
        private const int cstImpressoraEr = 0;

        // internas
        private bool disposed;
        /// <summary>
        /// Last raw return of a native call. It starts at -999999, so a failure mapped before any
        /// native call reports "Erro Desconhecido: -999999".
        /// </summary>
        private int iRetImpressora = -999999;
        /// <summary>
        /// Library handle; IntPtr.Zero means not loaded, and CarregarBiblioteca loads the library
        /// only while the handle is zero.
        /// </summary>
        public IntPtr hModule;
        /// <summary>
        /// Lines that ImprimirTextoLivre prints; null means there is nothing to print.
        /// </summary>
        public string[] asTexto;
        /// <summary>
        /// Message built by SS_TratarRetornoDUAL, which Executar copies into clsRetorno.
        /// </summary>
        private string _sMsgRet = string.Empty;

        #endregion

        #region PROPERTIES PUBLICAS

        public string assinaturaQRCODEVenda
        {
            get;
            set;
        }
        public string ChavedeAcesso
        {
            get;
            set;
        }
        /// <summary>
        /// Codigo and Mensagem read the static clsRetorno, so they show the latest result of any
        /// instance, not only this one.
        /// </summary>
        public string Codigo
        {
            get
            {
                return clsRetorno.Codigo;
            }
        }
        /// <summary>
        /// Full library path chosen in the constructor; it can be changed before the first
        /// Executar, because loading happens there only while hModule is zero.
        /// </summary>
        public string DLLName
        {
            get;
            set;
        }
        /// <summary>
        /// Text printed before the free-text lines, unless it is empty or "-1", which is the
        /// constructor default.
        /// </summary>
        public string LogoMarca
        {
            get;
            set;
        }
        public clsPublicas.eTipoImpressora Impressora
        {
            get;
            set;
        }
        public clsPublicas.eQualFuncao QualFuncao
        {
            get;
            set;
        }
        public string Mensagem
        {
            get
            {
                return clsRetorno.Mensagem;
            }
        }
        /// <summary>
        /// Porta selects which port keys GravarDadosImpressora writes, and PortaCfg is written as
        /// the speed.
        /// </summary>
        public string Porta
        {
            get;
            set;
        }
        public string PortaCfg
        {
            get;
            set;
        }
        public string QrCode
        {
            get;
            set;
        }
        /// <summary>
        /// Set by StatusGaveta to the drawer status number after a successful call.
        /// </summary>
        public string RetornoImpressora
        {
            get;
            set;
        }
        public string tpAmb
        {
            get;
            set;
        }
        public string tpExtrato
        {
            get;
            set;
        }
        public clsPublicas.eTamanho Tamanho
        {
            get;
            set;
        }
        public string TipoTextoLivre
        {
            get;
            set;
        }
        /// <summary>
        /// Xml is used only when XmlFile is null or empty.
        /// </summary>
        public string Xml
        {
            get;
            set;
        }
        public string XmlFile
        {
            get;
            set;
        }
        /// <summary>
        /// 'V' prints with type "1" and 'C' with type "2"; any other value prints nothing and
        /// Executar reports a failure.
        /// </summary>
        public char XmlTipo
        {
            get;
            set;
        }

        #endregion

        #region METODOS PUBLICOS

        /// <summary>
        /// Construtor: Definicao da posicao da Biblioteca de comunicacao Na Maquina.
        /// </summary>
        public clsDaruma()
        {
            // Resets the shared result to code "-1" whenever an instance is created.
            clsPublicas.AtualizarRetorno("-1", "Create Daruma", "");

            if (File.Exists(@"C:\debug_apagar.txt"))
            {
                File.Delete(@"C:\debug_apagar.txt");
            }

            if (File.Exists(@"debug_daruma_apagar.txt"))
            {
                File.Delete(@"debug_daruma_apagar.txt");
            }

            // The library is looked up first in DLLDRSAT under the 32-bit system folder, then
            // under the system folder, then by its bare file name. CarregarBiblioteca checks the
            // bare name with File.Exists, so it loads only when the file sits in the current
            // directory.
            DLLName = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86);
            DLLName = Path.Combine(DLLName, @"DLLDRSAT\DarumaFrameWork.dll");

            if (!File.Exists(DLLName))
            {
                DLLName = Path.Combine(Environment.SystemDirectory, @"DLLDRSAT\DarumaFrameWork.dll");

                if (!File.Exists(DLLName))
                {
                    DLLName = "DarumaFrameWork.dll";
                }
            }

            // Defaults: no logo, and 'V' so that DanfeSAT prints type "1" unless changed.
            TipoTextoLivre = "1";
            LogoMarca = "-1";
            XmlTipo = 'V';
            RetornoImpressora = string.Empty;
        }

        /// <summary>
        /// destrutor
        /// </summary>
        ~clsDaruma()
        {
            // The finalizer path frees nothing; only an explicit Dispose() releases the library
            // handle.
            Dispose(false);
        }

        /// <summary>
        /// Metodo Dispose AUTOMATICO
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Metodo Dispose
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
            // The disposed flag makes repeated calls do nothing, and zeroing the handle keeps
            // later code from freeing it twice.
            if (!disposed)
            {
                if (disposing) // libera somente se estiver executando interativo
                {
                    if (hModule != IntPtr.Zero)                     
                    {
                        cppInterop.FreeLibrary(hModule);
                    }

                    hModule = IntPtr.Zero;
                }

                disposed = true;
            }
        }

        /// <summary>
        /// Executar somente "XmlTipo"
        /// </summary>
        /// <returns></returns>
        public bool Executar()
        {
            bool bRet = false;        
            bool bSendRetornoImp = true;
            IntPtr ipMetodo = new IntPtr();
            IntPtr regAlterarValor = new IntPtr();

            // Writes an in-progress code "-1", which each later path overwrites.
            clsPublicas.AtualizarRetorno("-1", "DARUMA.Imprimir (%1)", "INICIO");

            try
            {
                // The library must load first because IniciarMetodo needs hModule. The && chain
                // stops at the first failure, and that step has already written its own code and
                // message. Both exports must resolve for every function, so a library lacking
                // either one fails all of them.
                if (CarregarBiblioteca() && IniciarMetodo(ref ipMetodo, "eDefinirProduto_Daruma") && IniciarMetodo(ref regAlterarValor, "regAlterarValor_Daruma"))
                {
                    // impressora definida

                    switch (Impressora)
                    {
                        // Only these two models are handled; any other Impressora falls to the
                        // default branch.
                        case clsPublicas.eTipoImpressora.DarumaDT35:
                        case clsPublicas.eTipoImpressora.DarumaDR700:
                            // QualFuncao values without a case here, such as DanfeNFCe or Nenhum,
                            // leave bRet false and get the message for whatever iRetImpressora
                            // last held.
                            switch (QualFuncao)
                            {                                
                                case clsPublicas.eQualFuncao.AcionarGaveta:
                                    bRet = AcionarGaveta();
                                    break;

                                case clsPublicas.eQualFuncao.DanfeSAT:
                                    bRet = ImprimirDanfeSAT(XmlTipo, (string.IsNullOrEmpty(XmlFile) ? Xml : XmlFile ));
                                    break;

                                case clsPublicas.eQualFuncao.GravarDadosImpressora:
                                    bRet = GravarDadosImpressora(regAlterarValor);
                                    break;

                                case clsPublicas.eQualFuncao.StatusGaveta:
                                    bRet = StatusGaveta();
                                    break;

                                case clsPublicas.eQualFuncao.TextoLivre:
                                    if(asTexto != null)
                                    {
                                        bRet = ImprimirTextoLivre();
                                    }
                                    else
                                    {
                                        bRet = true; // nao havendo o que imprimir retorne ok
                                    }
                                    break;
                            }
                            break;

                        default:
                            // Clearing bSendRetornoImp keeps this message from being replaced by
                            // the return-code mapping below.
                            bSendRetornoImp = false;
                            clsPublicas.AtualizarRetorno("-500005", "Impressora: Em Desenvolvimento");
                            break;
                    }

                    //trata retorno
                    if (!bRet)
                    {
                        // The mapped message replaces any message a failing step wrote earlier;
                        // for example, "Metodo Nao Localizado" from IniciarMetodo becomes the text
                        // for the last native return code.
                        if(bSendRetornoImp)
                        {
                            SS_TratarRetornoDUAL();
                            clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), _sMsgRet);
                        }
                    }
                    else
                    {
                        // Success is always reported as code "1" with the fixed success text.
                        clsPublicas.AtualizarRetorno(cstImpressoraOk.ToString(), clsPublicas.cstMsgOkRetornoImpressora);
                    }
                }               
            }
            catch (Exception ex)
            {
                // The exception text is cut to 200 characters. PadRight keeps Substring in range
                // for short messages, and Trim drops the padding.
                clsPublicas.AtualizarRetorno(

                                                clsPublicas.cstCdException,
                                                "DARUMA.Imprimir: %1",
                                                ex.Message.PadRight(200).Substring(0, 200).Trim()
                                                
                                             );
            }
            finally
            {
                // Only the local pointers are cleared; hModule stays loaded for the next Executar.
                ipMetodo = IntPtr.Zero;
                regAlterarValor = IntPtr.Zero;
            }

            return bRet;
        }

        #endregion

        #region METODOS PRIVADOS

        /// <summary>
        /// AcionarGaveta
        /// </summary>
        /// <returns></returns>
        private bool AcionarGaveta()
        {
            bool bRet = false;            
            IntPtr ipMetodo = new IntPtr();           

            // The export is looked up on every call; a missing export leaves bRet false, with code
            // 888888 set by IniciarMetodo.
            if (IniciarMetodo(ref ipMetodo, "iAcionarGaveta_DUAL_DarumaFramework")) 
            {
                bRet = GavetaAcionar(ipMetodo);
            }

            return bRet;

        }

        /// <summary>
        /// AlterarXmlDaruma
        /// </summary>
        /// <param name="ipMetodo"></param>
        /// <param name="sTag"></param>
        /// <param name="sConteudo"></param>
        /// <returns></returns>
        private bool AlterarXmlDaruma(IntPtr ipMetodo, string sTag, string sConteudo)
        {
            // Wrappers like this one turn the raw pointer into a delegate on each call and keep
            // the raw return in iRetImpressora, so a failure can be mapped to text later; only a
            // return of 1 counts as success.
            regAlterarValor_Daruma iAlterarValor = (regAlterarValor_Daruma)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(regAlterarValor_Daruma));
            iRetImpressora = iAlterarValor(sTag, sConteudo);

            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// CarregarBiblioteca
        /// </summary>
        /// <returns></returns>
        private bool CarregarBiblioteca()
        {
            // The library loads only once and later calls reuse hModule. If the path does not
            // exist nothing is loaded, and the failure is reported with code 999999 and the path
            // in the message.
            if (File.Exists(DLLName) && hModule == IntPtr.Zero)
            {
                hModule = cppInterop.LoadLibrary(DLLName);
            }

            if (hModule == IntPtr.Zero)
            {
                clsPublicas.AtualizarRetorno(

                                                clsPublicas.cstCdException,
                                                clsPublicas.cstMsgCarregarDLL,
                                                DLLName

                                             );
            }

            return (hModule != IntPtr.Zero);
        }

        /// <summary>
        /// DefinirProduto
        /// </summary>
        /// <param name="ipMetodo"></param>
        /// <param name="sProduto"></param>
        /// <returns></returns>
        private bool DefinirProduto(IntPtr ipMetodo, string sProduto)
        {
            eDefinirProduto_Daruma ed = (eDefinirProduto_Daruma)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(eDefinirProduto_Daruma));
            iRetImpressora = ed(sProduto);
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// GavetaAcionar
        /// </summary>
        /// <param name="ipMetodo"></param>
        /// <returns></returns>
        private bool GavetaAcionar(IntPtr ipMetodo)
        {
            iAcionarGaveta_DUAL_DarumaFramework iGaveta = (iAcionarGaveta_DUAL_DarumaFramework)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(iAcionarGaveta_DUAL_DarumaFramework));
            iRetImpressora = iGaveta();
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// GavetaStatus
        /// </summary>
        /// <param name="ipMetodoiStatus"></param>
        /// <returns></returns>
        private bool GavetaStatus(IntPtr ipMetodoiStatus, ref int iStatus)
        {
            rStatusGaveta_DUAL_DarumaFramework iGaveta = (rStatusGaveta_DUAL_DarumaFramework)Marshal.GetDelegateForFunctionPointer(ipMetodoiStatus, typeof(rStatusGaveta_DUAL_DarumaFramework));
            // The library fills iStatus through the ref parameter.
            iRetImpressora = iGaveta(ref iStatus);
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// GravarDadosImpressora
        /// </summary>
        /// <param name="ipSetChave"></param>
        /// <returns></returns>
        private bool GravarDadosImpressora(IntPtr ipSetChave)
        {
            bool bRet = false;

            // config geral
            bRet = AlterarXmlDaruma(ipSetChave, "DUAL\\EncontrarDUAL", "0");
            // Each key write runs only while every earlier write succeeded, so the first failing
            // key stops the chain and its code stays in iRetImpressora for the error message.
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "ECF\\EncontrarECF", "0");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "NFCE\\EncontrarImpressora", "0");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\EncontrarImpressora", "0");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "DUAL\\ControleAutomatico", "1");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "ECF\\ControleAutomatico", "1");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "MODEM\\ControleAutomatico", "1");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "NFCE\\IMPRESSORA\\ControleAutomatico", "1");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\IMPRESSORA\\ControleAutomatico", "1");
            bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\AcionarGuilhotina", "0");

            // porta comunicacao
            if (!string.IsNullOrEmpty(Porta))
            {

                // An empty Porta leaves all port keys untouched. "usb" in any case switches both
                // DUAL and SAT to USB. Any other value is taken as a COM number, e.g. "3" becomes
                // "COM3"; a name already starting with COM is kept.
                if (Porta.Equals("usb", StringComparison.InvariantCultureIgnoreCase))
                {
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "DUAL\\ComunicacaoUSB", "1");
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\IMPRESSORA\\ComunicacaoUSB", "1");
                }
                else
                {
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "DUAL\\ComunicacaoUSB", "0");
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\IMPRESSORA\\ComunicacaoUSB", "0");

                    string sPorta = Porta.StartsWith("COM", StringComparison.InvariantCultureIgnoreCase) ? Porta : "COM" + Porta;
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "DUAL\\PortaComunicacao", sPorta);
                    bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\IMPRESSORA\\PortaComunicacao", sPorta);
                }

                // The speed keys are written only when Porta is set, and PortaCfg is passed
                // unchanged for both DUAL and SAT.
                bRet = bRet && AlterarXmlDaruma(ipSetChave, "DUAL\\Velocidade", PortaCfg);
                bRet = bRet && AlterarXmlDaruma(ipSetChave, "SAT\\IMPRESSORA\\Velocidade", PortaCfg);
                
            }

            return bRet;
        }

        /// <summary>
        /// ImprimirDanfeSAT
        /// </summary>
        /// <param name="cFuncao"></param>
        /// <param name="sStr"></param>
        /// <returns></returns>
        private bool ImprimirDanfeSAT(char cFuncao, string sStr)
        {
            bool bRet = false;           
            IntPtr ipMetodo = new IntPtr();

            // Type "1" is sent for 'V' and "2" for 'C'; sStr is passed exactly as given, whether
            // it came from XmlFile or from Xml.
            if (cFuncao == 'V' || cFuncao == 'C')
            {
                if (IniciarMetodo(ref ipMetodo, "iImprimirCFe_SAT_Daruma"))
                {
                    bRet = ImprimirSat(ipMetodo, sStr, (cFuncao == 'V' ? "1" : "2"));
                }
            }

            if (bRet)
            {
                // After a successful print the free-text lines follow with zero feed lines; their
                // result does not change the return value.
                ImprimirTextoLivre(0);
            }

            return bRet;
        }

        /// <summary>
        /// ImprimirTextoLivre
        /// </summary>
        /// <param name="iLinhas"></param>
        /// <returns></returns>
        private bool ImprimirTextoLivre(int iLinhas = 5)
        {
            bool bRet = false;
            string sTxt = string.Empty;
            IntPtr ipMetodo = new IntPtr();

            if (IniciarMetodo(ref ipMetodo, "iImprimirTexto_DUAL_DarumaFramework"))
            {
                // With no lines, only the trailer below is sent.
                bRet = true; // nao havendo o que imprimir retorne ok
                if (asTexto != null)
                {
                    // The logo text goes out first, and its return is not checked.
                    if (LogoMarca != string.Empty && LogoMarca != "-1")
                    {
                        ImprimirTexto(ipMetodo, LogoMarca);
                    }

                    for (int i = 0; i < asTexto.Length; i++)
                    {
                        // Lines are joined with "<l></l>" and sent in batches: once the buffer
                        // passes 1899 characters it is printed and emptied. Trace with three
                        // 700-character lines: the buffer grows to 707, then 1414, then 2121,
                        // which triggers one call, and the trailer goes out alone.
                        sTxt += asTexto[i] + "<l></l>";
                        if (sTxt.Length > 1899)
                        {
                            bRet = ImprimirTexto(ipMetodo, sTxt);
                            sTxt = string.Empty;
                            // A failed batch stops the loop, and the && below then skips the
                            // trailer.
                            if (!bRet)
                            {
                                break;
                            }
                        }

                    }
                }

                // Whatever remains in the buffer goes out with a trailer built from iLinhas, for
                // example "<sl>5<sl><gui></gui>" with the default of 5.
                bRet = bRet && ImprimirTexto(ipMetodo, sTxt + "<sl>" + iLinhas.ToString() + "<sl><gui></gui>");
            }

            return bRet;
        }

        /// <summary>
        /// IniciarMetodo
        /// </summary>
        /// <param name="intPtr"></param>
        /// <param name="sMetodos"></param>
        /// <returns></returns>
        private bool IniciarMetodo(ref IntPtr intPtr, string sMetodos)
        {
            bool bRet = false;

            try
            {
                // With no library loaded this returns false without writing any message.
                if (hModule != IntPtr.Zero)
                {
                    // The lookup uses the exact export name; a miss reports code 888888 with the
                    // name in the message.
                    intPtr = cppInterop.GetProcAddress(hModule, sMetodos);
                    bRet = (intPtr != IntPtr.Zero);

                    if (!bRet)
                    {
                        clsPublicas.AtualizarRetorno(

                                                        clsPublicas.cstCdGenErr,
                                                        clsPublicas.cstMsgCarregarMetodo,
                                                        sMetodos

                                                     );
                    }
                }
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno(

                                                clsPublicas.cstCdException,
                                                "INICIARMETODO_DARUMA: %1", 
                                                ex.Message.PadRight(200).Substring(0, 200).Trim()
                                            );
            }

            return bRet;
        }

        /// <summary>
        /// ImprimirSat
        /// </summary>
        /// <param name="ipMetodo"></param>
        /// <param name="sTexto"></param>
        /// <param name="sTipo"></param>
        /// <returns></returns>
        private bool ImprimirSat(IntPtr ipMetodo, string sTexto, string sTipo)
        {
            iImprimirCFe_SAT_Daruma iTexto = (iImprimirCFe_SAT_Daruma)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(iImprimirCFe_SAT_Daruma));
            iRetImpressora = iTexto(sTexto, sTipo);
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// ImprimirTexto
        /// </summary>
        /// <param name="ipMetodo"></param>
        /// <param name="sTexto"></param>
        /// <returns></returns>
        private bool ImprimirTexto(IntPtr ipMetodo, string sTexto)
        {
            iImprimirTexto_DUAL_DarumaFramework iTexto = (iImprimirTexto_DUAL_DarumaFramework)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(iImprimirTexto_DUAL_DarumaFramework));
            iRetImpressora = iTexto(sTexto, 0);
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// StatusGaveta
        /// </summary>
        /// <returns></returns>
        private bool StatusGaveta()
        {
            bool bRet = false;
            IntPtr ipMetodo = new IntPtr();
            int iStatus = -1;

            if (IniciarMetodo(ref ipMetodo, "rStatusGaveta_DUAL_DarumaFramework"))
            {
                bRet = GavetaStatus(ipMetodo, ref iStatus);
                // RetornoImpressora changes only on success, so after a failure it keeps whatever
                // it held before.
                if (bRet)
                {
                    RetornoImpressora = iStatus.ToString();                    
                }
            }
            return bRet;
        }

        /// <summary>
        /// Verificar Texto do retorno Impressora baseado somente no resultado da Biblioteca
        /// </summary>
        /// <returns></returns>
        private bool SS_TratarRetornoDUAL()
        {
            bool bRet = false;

            try
            {
                _sMsgRet = string.Empty;

                // Only 1 counts as success. Known codes get fixed texts, and any other value is
                // reported with its number, so -3 gives "Erro Desconhecido: -3".
                switch (iRetImpressora)
                {
                    case cstImpressoraOk:
                        bRet = true;
                        break;
                    case 0: _sMsgRet = "Erro de comunicação, não foi possível enviar o método"; break;
                    case -1: _sMsgRet = "Erro de atualização de Chave"; break;
                    case -2: _sMsgRet = "Linhas e Colunas inválidas"; break;
                    case -27: _sMsgRet = "Erro Genérico"; break;
                    case -50: _sMsgRet = " Impressora OFF-LINE"; break;
                    case -51: _sMsgRet = "Impressora sem papel"; break;
                    case -52: _sMsgRet = "Impressora inicializando"; break;
                    case -54: _sMsgRet = "Tampa aberta"; break;
                    case -99: _sMsgRet = "Método não executado, parâmetro inválido"; break;

                    default: _sMsgRet = "Erro Desconhecido: " + iRetImpressora.ToString(); break;
                }
            }

            catch(Exception ex)
            {
                _sMsgRet = "Erro SS_TratarRetornoDUAL: " + ex.Message;
            }

            return bRet;
        }

        #endregion       
    }
}
