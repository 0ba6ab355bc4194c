/*
 * Loads the SI300 native library at run time, looks up its exported functions by name and calls
 * them through delegates to drive a receipt printer and its cash drawer. Callers set properties
 * such as Impressora, QualFuncao, Xml or XmlFile, and asTexto, then call Executar. Executar loads
 * the library, finds the open-port and close-port functions and opens the port. It then runs one
 * action chosen by printer type and QualFuncao, records the outcome through
 * clsPublicas.AtualizarRetorno, and closes the port in its finally block. Every native wrapper
 * except the drawer-status one stores its return code in iRetImpressora, which Executar reads when
 * it reports a failure. Dispose or the finalizer frees the module handle.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using clsSATImprime.Classes;
using static clsSATImprime.Classes.clsPublicas;

namespace clsSATImprime.SWEDA
{
    /// <summary>
    /// Holds the library handle and the job settings for one printer. The same instance can run
    /// Executar again and reuses the loaded module.
    /// </summary>
    class clsSweda
    {
        #region "variaveis"
        /// <summary>
        /// Guards Dispose(bool) so its cleanup runs only once.
        /// </summary>
        private bool disposed = false;
        /// <summary>
        /// Handle returned by LoadLibrary. Zero means nothing is loaded, and IniciarMetodo then
        /// finds no function.
        /// </summary>
        public IntPtr hModule = new IntPtr();
        /// <summary>
        /// Lines of free text. ImprimirTextoLivre ends each one with "&lt;l&gt;&lt;/l&gt;", and
        /// null means there is nothing to print.
        /// </summary>
        public string[] asTexto;

        #endregion

        #region "constantes"
        /// <summary>
        /// Every native wrapper treats a return value of exactly 1 as success, and any other value
        /// as failure.
        /// </summary>
        private const int cstImpressoraOk = 1;
        private const int cstImpressoraEr = 0;
        #endregion

        // Properties
        public string assinaturaQRCODEVenda { get; set; }
        public string ChavedeAcesso { get; set; }
        /// <summary>
        /// Codigo and Mensagem read clsRetorno instead of a field here, so they report the result
        /// that AtualizarRetorno last stored there.
        /// </summary>
        public string Codigo { get { return clsRetorno.Codigo; } }
        public string DadosAdicionaisCfg { get; set; }
        public string DLLName { get; set; }
        public eTipoImpressora Impressora { get; set; }
        public eQualFuncao QualFuncao { get; set; }
        public string Mensagem { get { return clsRetorno.Mensagem; } }
        public string Porta { get; set; }
        public string PortaCfg { get; set; }
        public string QrCode { get; set; }
        public string RetornoImpressora { get; set; }
        /// <summary>
        /// When set to 1, a successful DANFE print is followed by ImprimirTextoLivre, which feeds
        /// lines and sends the cut tag.
        /// </summary>
        public int tpAcionarGuilhotina { get; set; }
        public string tpAmb { get; set; }
        /// <summary>
        /// Passed to ImprimirSat: "C" gives tpCupom 0, and any other value, including null, gives
        /// 1.
        /// </summary>
        public string tpExtrato { get; set; }
        public eTamanho Tamanho { get; set; }
        public string TipoTextoLivre { get; set; }
        public string Xml { get; set; }
        public string XmlFile { get; set; }
        /// <summary>
        /// ImprimirDanfeSAT prints only when this is 'V' or 'C'. The constructor sets it to 'V'.
        /// </summary>
        public char XmlTipo { get; set; }
        /// <summary>
        /// Return code of the last native call. It stays -999999 until a native call runs.
        /// </summary>
        private int iRetImpressora = -999999;

        #region "Constructor"
        /// <summary>
        /// Records a starting result of "-1", deletes two debug files if they exist and picks the
        /// library path.
        /// </summary>
        public clsSweda()
        {

            clsPublicas.AtualizarRetorno("-1", "Create Sweda", "");

            if (System.IO.File.Exists(@"C:\debug_apagar.txt"))
                System.IO.File.Delete(@"C:\debug_apagar.txt");


            if (System.IO.File.Exists("debug_sweda_apagar.txt"))
                System.IO.File.Delete("debug_sweda_apagar.txt");



            // Paths are tried in order: the x86 system folder under DLLSWEDA, the x86 system
            // folder itself, then the system directory under DLLSWEDA. The bare name comes last,
            // and CarregarBiblioteca loads it only if File.Exists finds it relative to the current
            // directory.
            DLLName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SystemX86);
            DLLName = System.IO.Path.Combine(DLLName, "DLLSWEDA\\SI300.dll");
            if (!System.IO.File.Exists(DLLName))
            {
                DLLName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.SystemX86);
                DLLName = System.IO.Path.Combine(DLLName, "SI300.dll");
                if (!System.IO.File.Exists(DLLName))
                {
                    DLLName = System.IO.Path.Combine(System.Environment.SystemDirectory, "DLLSWEDA\\SI300.dll");
                    if (!System.IO.File.Exists(DLLName))
                        DLLName = "SI300.dll";
                }
            }

            TipoTextoLivre = "1";
            XmlTipo = 'V';
            RetornoImpressora = string.Empty;

        }
        #endregion
        #region "Destructor"
        /// <summary>
        /// The native library is released by Dispose, or by the finalizer when Dispose is never
        /// called.
        /// </summary>
        ~clsSweda()
        {
            // The handle is freed and set to zero first, so Dispose(false) then only marks the
            // object as disposed.
            if (hModule != System.IntPtr.Zero) { cppInterop.FreeLibrary(hModule); }
            hModule = IntPtr.Zero;
            Dispose(false);
        }
        #endregion

        #region "Dispose"
        public void Dispose()
        {
            // Frees the module now and suppresses the finalizer so cleanup does not run a second
            // time.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        protected virtual void Dispose(bool disposing)
        {
            if (disposed)
                return;

            // The handle is set to zero after FreeLibrary so a later call cannot free it again.
            if (hModule != System.IntPtr.Zero) { cppInterop.FreeLibrary(hModule); }
            hModule = IntPtr.Zero;
            disposed = true;
        }
        #endregion

        #region "Public Methods"
        /// <summary>
        /// Returns true only when the chosen action succeeds. If the library or a function is
        /// missing, it returns false with the error already recorded by CarregarBiblioteca or
        /// IniciarMetodo.
        /// </summary>
        public bool Executar()
        {
            bool bRetorno = false;
            bool statusPortaAberta = false;
            // Cleared only for an unsupported printer type, so that the generic printer-error
            // message does not overwrite the -500005 result.
            bool bDesenvolvimento = true;
            IntPtr ipAbrirPorta;
            IntPtr ipFecharPorta;

            ipAbrirPorta = new IntPtr();
            ipFecharPorta = new IntPtr();

            clsPublicas.AtualizarRetorno("-1", "SWEDA.Imprimir (%1)", "INICIO");
            try
            {
                if (CarregarBiblioteca())
                {
                    if (IniciarMetodo(ref ipAbrirPorta, "SI300_eBuscarPortaVelocidade") && IniciarMetodo(ref ipFecharPorta, "SI300_fecharPorta"))
                    {

                        // An empty value or "usb" in any case becomes "USB". Any other value gets
                        // a "COM" prefix, so "3" becomes "COM3".
                        if (string.IsNullOrEmpty(Porta) || Porta.Equals("usb", StringComparison.InvariantCultureIgnoreCase)) { Porta = "USB"; } else { Porta = "COM" + Porta; }

                        if (AbrirPorta(ipAbrirPorta))
                        {
                            statusPortaAberta = true;
                            switch (Impressora)
                            {
                                case eTipoImpressora.SwedaSI300:

                                    switch (QualFuncao)
                                    {

                                        case eQualFuncao.AcionarGaveta:
                                            bRetorno = AcionarGaveta();
                                            break;

                                        case eQualFuncao.DanfeSAT:
                                            // XmlFile is preferred whenever it is not empty, and
                                            // Xml is used otherwise.
                                            bRetorno = ImprimirDanfeSAT(XmlTipo, (!string.IsNullOrEmpty(XmlFile) ? XmlFile : Xml));
                                            break;

                                        case eQualFuncao.StatusGaveta:
                                            bRetorno = StatusGaveta();
                                            break;

                                        case eQualFuncao.TextoLivre:
                                            // TextoLivre with a null asTexto counts as success
                                            // without calling the printer.
                                            if (asTexto != null)
                                            {
                                                bRetorno = ImprimirTextoLivre(2);
                                            }
                                            else
                                            {
                                                bRetorno = true;
                                            }
                                            break;
                                        // An unhandled QualFuncao leaves bRetorno false, so the
                                        // failure message carries the code from the last native
                                        // call, which is the port-open result.
                                        default:
                                            break;
                                    }

                                    break;

                                default:
                                    bDesenvolvimento = false;
                                    clsPublicas.AtualizarRetorno("-500005", "Impressora: Em Desenvolvimento");
                                    break;
                            }


                            // The printer-error message reports iRetImpressora from the last
                            // native call that stored a code. For StatusGaveta that is the
                            // port-open result.
                            if (!bRetorno)
                            {
                                if (bDesenvolvimento) { clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), "Erro Retornado Pela Impressora"); }
                            }
                            else
                            {
                                clsPublicas.AtualizarRetorno(cstImpressoraOk.ToString(), "Comando Executado com Sucesso");
                            }
                        }
                        else
                        {
                            // Here iRetImpressora holds the non-1 code returned by the open-port
                            // function.
                            clsPublicas.AtualizarRetorno(iRetImpressora.ToString(), "Erro no Canal de Comunicacao Com a Impressora");
                        }

                    }
                }

            }

            catch (Exception ex)
            {
                // The message is padded and then cut so Substring never overruns: "abc" stays
                // "abc", and a longer message keeps its first 200 characters.
                clsPublicas.AtualizarRetorno("999999", "SWEDA.Imprimir: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }

            finally
            {
                // The port is closed only if it was opened. The close result is ignored, so it
                // does not change bRetorno, although it does overwrite iRetImpressora after the
                // report has been made.
                if (statusPortaAberta) { FecharPorta(ipFecharPorta); }
                ipAbrirPorta = IntPtr.Zero;
                ipFecharPorta = IntPtr.Zero;

            }

            return bRetorno;
        }
        #endregion

        #region "Private Methods"

        // Executar Comandos 
        private bool AbrirPorta(IntPtr ipMetodo)
        {
            // Calls SI300_eBuscarPortaVelocidade with no arguments, so the Porta value computed in
            // Executar is not passed to it.
            SI300_eBuscarPortaVelocidade eMetodo;
            eMetodo = (SI300_eBuscarPortaVelocidade)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_eBuscarPortaVelocidade));
            iRetImpressora = eMetodo();
            return iRetImpressora == cstImpressoraOk;
        }
        /// <summary>
        /// Finds SI300_iAcionarGaveta in the loaded module and calls it through GavetaAcionar. If
        /// the function is missing, it returns false.
        /// </summary>
        private bool AcionarGaveta()
        {
            bool bRetorno = false;
            IntPtr ipMetodo;

            ipMetodo = new IntPtr();

            if (IniciarMetodo(ref ipMetodo, "SI300_iAcionarGaveta"))
            {
                bRetorno = GavetaAcionar(ipMetodo);
            }

            return bRetorno;
        }
        /// <summary>
        /// Loads the module only if the file exists and nothing is loaded yet. Otherwise it reuses
        /// the handle from an earlier call.
        /// </summary>
        private bool CarregarBiblioteca()
        {
            if (System.IO.File.Exists(DLLName) && hModule == IntPtr.Zero) { hModule = cppInterop.LoadLibrary(DLLName); }
            if (hModule == IntPtr.Zero) { clsPublicas.AtualizarRetorno("999999", "Erro ao Carregar DLL. Verifique [%1]", DLLName); }
            return hModule != IntPtr.Zero;
        }
        /// <summary>
        /// Wraps SI300_fecharPorta and stores its return code in iRetImpressora.
        /// </summary>
        private bool FecharPorta(IntPtr ipMetodo)
        {
            SI300_fecharPorta eMetodo;
            eMetodo = (SI300_fecharPorta)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_fecharPorta));
            iRetImpressora = eMetodo();
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// Wraps SI300_iAcionarGaveta. Success means the driver returned 1.
        /// </summary>
        private bool GavetaAcionar(IntPtr ipMetodo)
        {
            SI300_iAcionarGaveta eMetodo;
            eMetodo = (SI300_iAcionarGaveta)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_iAcionarGaveta));
            iRetImpressora = eMetodo();
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// Unlike the other wrappers, this one keeps the return code in a local variable, so
        /// iRetImpressora keeps its earlier value.
        /// </summary>
        private bool GavetaStatus(IntPtr ipMetodo, ref int iStatus)
        {
            SI300_rStatusGaveta eMetodo;
            int iRetorno;

            eMetodo = (SI300_rStatusGaveta)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_rStatusGaveta));

            // iStatus is passed by reference so the driver can fill it. The driver's return code alone decides success here.
            iRetorno = eMetodo(ref iStatus);

            return iRetorno == cstImpressoraOk;
        }

        /// <summary>
        /// Any cFuncao other than 'V' or 'C' returns false without calling the printer.
        /// </summary>
        private bool ImprimirDanfeSAT(char cFuncao, string sStr)
        {
            bool bRetorno = false;
            IntPtr ipMetodo;

            ipMetodo = new IntPtr();
            if (cFuncao == 'V' || cFuncao == 'C')
            {
                if (IniciarMetodo(ref ipMetodo, "SI300_iImprimirXML"))
                {
                    bRetorno = ImprimirSat(ipMetodo, sStr, tpExtrato);
                }

            }

            if (bRetorno)
            {
                // The result of the cut is ignored. Because ImprimirTextoLivre also reads asTexto,
                // any lines set there are printed after the receipt.
                if (tpAcionarGuilhotina == 1) { ImprimirTextoLivre(); }
            }

            return bRetorno;
        }

        /// <summary>
        /// Example: asTexto {"A","B"} builds "A&lt;l&gt;&lt;/l&gt;B&lt;l&gt;&lt;/l&gt;", then
        /// "&lt;sl&gt;2&lt;/sl&gt;" and "&lt;gui&gt;&lt;/gui&gt;" are sent. The result depends on
        /// the text and the cut, and the line-feed result is ignored.
        /// </summary>
        private bool ImprimirTextoLivre(int iLinhas=2)
        {
            bool bRetorno = false;
            string sTexto = string.Empty;
            IntPtr ipMetodo;
            ipMetodo = new IntPtr();
            if (asTexto != null)
            {

                for (int i = 0; i < asTexto.Length; i++)
                {
                    sTexto = sTexto + asTexto[i] + "<l></l>";
                }

            }
            if (IniciarMetodo(ref ipMetodo, "SI300_iImprimirTexto"))
            {

                if (!string.IsNullOrEmpty(sTexto)) { bRetorno = ImprimirTexto(ipMetodo, sTexto); }
                else { bRetorno = true; }

                if (bRetorno)
                {
                    ImprimirTexto(ipMetodo, "<sl>" + iLinhas.ToString() + "</sl>");
                    bRetorno = ImprimirTexto(ipMetodo, "<gui></gui>");
                }


            }
            return bRetorno;
        }


        /// <summary>
        /// With no module loaded, this returns false without recording any message. Exceptions are
        /// recorded and also give false.
        /// </summary>
        private bool IniciarMetodo(ref IntPtr intPtr, string sMetodos)
        {
            bool bRetorno = false;

            try
            {
                if (hModule != System.IntPtr.Zero)
                {
                    intPtr = cppInterop.GetProcAddress(hModule, sMetodos);
                    bRetorno = intPtr != System.IntPtr.Zero;
                    if (!bRetorno) { clsPublicas.AtualizarRetorno("888888", "Metodo Nao Localizado. Verifique [%1]", sMetodos); }
                }
            }
            catch (Exception ex)
            {
                clsPublicas.AtualizarRetorno("999999", "INICIARMETODO_SWEDA: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }

            return bRetorno;
        }

        /// <summary>
        /// Both delegates wrap the same address, the one found as SI300_iImprimirXML, and they
        /// differ only in the name of the first parameter. The choice comes from
        /// DadosAdicionaisCfg: for "x-y-strxml;z", the first segment split on '-' gives "STRXML" as
        /// its third part, and eMetodo2 is used.
        /// </summary>
        private bool ImprimirSat(IntPtr ipMetodo, string sTexto, string sTipo)
        {
            SI300_iImprimirXML eMetodo1;
            SI300_iImprimirXMLString eMetodo2;
            eMetodo1 = (SI300_iImprimirXML)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_iImprimirXML));
            eMetodo2 = (SI300_iImprimirXMLString)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_iImprimirXMLString));

            string[] sCfgs;
            string sXmlOuStrXml = "XML";
            if (!string.IsNullOrEmpty(DadosAdicionaisCfg))
            {
                sCfgs = DadosAdicionaisCfg.Split(';');
                // The outer check requires a non-empty first segment. The inner check requires at
                // least three parts separated by '-' and a non-empty first part. If either check
                // fails, "XML" is kept.
                if (sCfgs != null && sCfgs.Count() >= 1 && sCfgs[0] != string.Empty)
                {
                    sCfgs = sCfgs[0].Split('-');
                    if (sCfgs != null && sCfgs.Count() >= 3 && sCfgs[0] != string.Empty)
                    {
                        sXmlOuStrXml = sCfgs[2].Trim().ToUpper();
                    }
                }
            }

            if (sXmlOuStrXml == "STRXML")
            {
                // tpCupom is 0 for "C" and 1 otherwise. Authorization, date, token and CSC are
                // passed as null, viaEstabelecimento as 0 and Endereco as true.
                iRetImpressora = eMetodo2(sTexto, null, null, (sTipo == "C" ? 0 : 1), null, null, 0, true);
            }
            else
            {
                iRetImpressora = eMetodo1(sTexto, null, null, (sTipo == "C" ? 0 : 1), null, null, 0, true);
            }
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// Sends the tagged text with 0 as the second argument. Success means the driver returned
        /// 1.
        /// </summary>
        private bool ImprimirTexto(IntPtr ipMetodo, string sTexto)
        {
            SI300_iImprimirTexto eMetodo;
            eMetodo = (SI300_iImprimirTexto)Marshal.GetDelegateForFunctionPointer(ipMetodo, typeof(SI300_iImprimirTexto));
            iRetImpressora = eMetodo(sTexto, 0);
            return iRetImpressora == cstImpressoraOk;
        }

        /// <summary>
        /// iStatus starts at -1. It is written to RetornoImpressora only when the driver reports
        /// success, so on failure RetornoImpressora keeps its previous value.
        /// </summary>
        private bool StatusGaveta()
        {
            bool bRetorno = false;
            IntPtr ipMetodo;

            ipMetodo = new IntPtr();
            int iStatus = -1;
            if (IniciarMetodo(ref ipMetodo, "SI300_rStatusGaveta"))
            {
                bRetorno = GavetaStatus(ipMetodo, ref iStatus);
                if (bRetorno)
                {
                    RetornoImpressora = iStatus.ToString();
                }
            }
            return bRetorno;
        }




        #endregion

        /// <summary>
        /// These delegates must match the exported signatures and the cdecl convention. Their
        /// string parameters use the default ANSI marshalling.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_eBuscarPortaVelocidade();

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_fecharPorta();

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_iAcionarGaveta();

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_iImprimirTexto(string texto, int tamanho);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_iImprimirXML(string pszPath, string ptAutorizacao, string dhRecto, int tpCupom, string CIDTOKEN, string CSC, int viaEstabelecimento, bool Endereco);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_iImprimirXMLString(string stringXml, string ptAutorizacao, string dhRecto, int tpCupom, string CIDTOKEN, string CSC, int viaEstabelecimento, bool Endereco);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_rStatusGaveta(ref int GavetaStatus);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_regModoGaveta(string status);

        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        public delegate int SI300_regPortaComunicacao(string pszPorta);
    }
}
