/*
 * Wraps a native SAT library that uses the StdCall convention behind the ISATSAT and ISATModelo
 * interfaces. A caller first sets DLLName and calls CarregarBiblioteca to load the module. It then
 * sets the write-only properties, such as session number, activation code, CNPJs and sale or
 * cancellation data, that the SAT_ methods read. Each SAT_ method turns the function pointer held
 * in clsSAT.intPtr into the delegate for one export, calls it with the stored fields, and returns
 * the native pointer it gets back, also keeping it in pRet. The module handle is released only by
 * the finalizer.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace ShopSAT.Classes
{
    internal class clsSAT_stdcall : ISATSAT, ISATModelo
    {
        /// <summary>
        /// Each delegate mirrors one native export under the StdCall convention, so parameter order
        /// and types must match that export exactly or the native side reads its arguments wrongly.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr AssociarAssinatura(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr AtivarSAT(int numeroSessao, int subComando, string codigoDeAtivacao, string CNPJ, int cUF);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr AtualizarSoftwareSAT(int numeroSessao, string codigoDeAtivacao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr BloquearSAT(int numeroSessao, string codigoDeAtivacao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr CancelarUltimaVenda(int numeroSessao, string codigoDeAtivacao, string chave, string dadosCancelamento);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ComunicarCertificadoICPBRASIL(int numeroSessao, string codigoDeAtivacao, string certificado);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ConfigurarInterfaceDeRede(int numeroSessao, string codigoDeAtivacao, string dadosConfiguracao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ConsultarNumeroSessao(int numeroSessao, int cNumeroDeSessao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ConsultarSAT(int numeroSessao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ConsultarStatusOperacional(int numeroSessao, string codigoDeAtivacao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr DesbloquearSAT(int numeroSessao, string codigoDeAtivacao);

        /// <summary>
        /// The only export here that takes no arguments, not even the session number.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr DesligarSAT();

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr EnviarDadosVenda(int numeroSessao, string codigoDeAtivacao, string dadosVenda);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr ExtrairLogs(int numeroSessao, string codigoDeAtivacao);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr TesteFimAFim(int numeroSessao, string codigoDeAtivacao, string dadosVenda);

        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate IntPtr TrocarCodigoDeAtivacao(int numeroSessao, string codigoDeAtivacao, int opcao, string novoCodigo, string confNovoCodigo);

        /// <summary>
        /// Pointer from the most recent SAT_ call; every call overwrites it, so it is not tied to
        /// any one operation.
        /// </summary>
        private IntPtr pRet;

        private string m_assinaturaCNPJs;

        private string m_chave;

        private string m_codigoDeAtivacao;

        private int m_cUFSAT;

        private string m_dadosCancelamento;

        private string m_dadosVenda;

        private string m_DLLName;

        private string m_EMITCNPJ;

        /// <summary>
        /// IntPtr.Zero means no module is loaded; both CarregarBiblioteca and the finalizer test
        /// for that value before acting.
        /// </summary>
        private IntPtr m_hModule;

        /// <summary>
        /// Sent as the first argument to every export except DesligarSAT.
        /// </summary>
        private int m_numeroSessao;

        private string m_SHCNPJ;

        private int m_subComando;

        /// <summary>
        /// These setters only store values, and the SAT_ methods read them later, so a value stays
        /// in effect for every following call until it is set again.
        /// </summary>
        public string assinaturaCNPJs
        {
            set
            {
                m_assinaturaCNPJs = value;
            }
        }

        public string chave
        {
            set
            {
                m_chave = value;
            }
        }

        public string codigoDeAtivacao
        {
            set
            {
                m_codigoDeAtivacao = value;
            }
        }

        /// <summary>
        /// Readable as well as writable; only SAT_AtivarSAT sends it to the library.
        /// </summary>
        public int cUFSAT
        {
            get
            {
                return m_cUFSAT;
            }
            set
            {
                m_cUFSAT = value;
            }
        }

        public string dadosCancelamento
        {
            set
            {
                m_dadosCancelamento = value;
            }
        }

        public string dadosVenda
        {
            set
            {
                m_dadosVenda = value;
            }
        }

        public string DLLName
        {
            set
            {
                m_DLLName = value;
            }
        }

        public string EMITCNPJ
        {
            set
            {
                m_EMITCNPJ = value;
            }
        }

        /// <summary>
        /// Read-only outside the class; only CarregarBiblioteca and the finalizer change the
        /// handle.
        /// </summary>
        public IntPtr hModule
        {
            get
            {
                return m_hModule;
            }
        }

        public int numeroSessao
        {
            set
            {
                m_numeroSessao = value;
            }
        }

        /// <summary>
        /// Only SAT_AtivarSAT sends this value to the library.
        /// </summary>
        public int subComando
        {
            get
            {
                return m_subComando;
            }
            set
            {
                m_subComando = value;
            }
        }

        public string SHCNPJ
        {
            set
            {
                m_SHCNPJ = value;
            }
        }

        /// <summary>
        /// Starts with no module and an empty DLLName, so CarregarBiblioteca returns false until
        /// DLLName names an existing file.
        /// </summary>
        public clsSAT_stdcall()
        {
            m_hModule = IntPtr.Zero;
            m_DLLName = string.Empty;
        }

        /// <summary>
        /// Runs when the garbage collector finalizes the object, so the library stays loaded for
        /// the object's lifetime; the handle is reset to IntPtr.Zero after freeing.
        /// </summary>
        ~clsSAT_stdcall()
        {
            if (m_hModule != IntPtr.Zero)
            {
                cppInterop.FreeLibrary(m_hModule);
            }
            m_hModule = IntPtr.Zero;
        }

        /// <summary>
        /// Calls LoadLibrary only when the file exists and no handle is held yet, then reports
        /// whether a handle is held. For example, a second call after a successful load skips
        /// loading and returns true. On a fresh instance, a missing file or a failed LoadLibrary
        /// both leave IntPtr.Zero and return false.
        /// </summary>
        public bool CarregarBiblioteca()
        {
            if (File.Exists(m_DLLName) && m_hModule == IntPtr.Zero)
            {
                m_hModule = cppInterop.LoadLibrary(m_DLLName);
            }
            return m_hModule != IntPtr.Zero;
        }

        public IntPtr SAT_AssociarAssinatura()
        {
            // Precondition: clsSAT.intPtr must already point at the AssociarAssinatura export when
            // this runs. The delegate is built from that pointer, not from m_hModule, and every
            // SAT_ method reinterprets the same field with its own signature.
            AssociarAssinatura associarAssinatura = (AssociarAssinatura)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(AssociarAssinatura));
            // The CNPJ argument is m_SHCNPJ followed directly by m_EMITCNPJ with no separator. For
            // example, "11" and "22" give "1122", and a null field counts as empty in C#
            // concatenation.
            pRet = associarAssinatura(m_numeroSessao, m_codigoDeAtivacao, m_SHCNPJ + m_EMITCNPJ, m_assinaturaCNPJs);
            return pRet;
        }

        public IntPtr SAT_AtualizarSoftwareSAT()
        {
            AtualizarSoftwareSAT atualizarSoftwareSAT = (AtualizarSoftwareSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(AtualizarSoftwareSAT));
            pRet = atualizarSoftwareSAT(m_numeroSessao, m_codigoDeAtivacao);
            return pRet;
        }

        public IntPtr SAT_AtivarSAT()
        {
            AtivarSAT ativarSAT = (AtivarSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(AtivarSAT));
            // Unlike AssociarAssinatura, this sends m_EMITCNPJ alone, together with the stored
            // subComando and cUFSAT.
            pRet = ativarSAT(m_numeroSessao, m_subComando, m_codigoDeAtivacao, m_EMITCNPJ, m_cUFSAT);
            return pRet;
        }

        public IntPtr SAT_BloquearSAT()
        {
            BloquearSAT bloquearSAT = (BloquearSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(BloquearSAT));
            pRet = bloquearSAT(m_numeroSessao, m_codigoDeAtivacao);
            return pRet;
        }

        public IntPtr SAT_CancelarUltimaVenda()
        {
            CancelarUltimaVenda cancelarUltimaVenda = (CancelarUltimaVenda)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(CancelarUltimaVenda));
            // Needs chave and dadosCancelamento set beforehand; if they were never set, the fields
            // are still null.
            pRet = cancelarUltimaVenda(m_numeroSessao, m_codigoDeAtivacao, m_chave, m_dadosCancelamento);
            return pRet;
        }

        public IntPtr SAT_ComunicarCertificadoICPBRASIL()
        {
            ComunicarCertificadoICPBRASIL comunicarCertificadoICPBRASIL = (ComunicarCertificadoICPBRASIL)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ComunicarCertificadoICPBRASIL));
            // The certificado argument is taken from m_assinaturaCNPJs, so the caller sets
            // assinaturaCNPJs to the certificate content before this call.
            pRet = comunicarCertificadoICPBRASIL(m_numeroSessao, m_codigoDeAtivacao, m_assinaturaCNPJs);
            return pRet;
        }

        public IntPtr SAT_ConfigurarInterfaceDeRede()
        {
            ConfigurarInterfaceDeRede configurarInterfaceDeRede = (ConfigurarInterfaceDeRede)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ConfigurarInterfaceDeRede));
            // The configuration argument is always an empty string; no property feeds it.
            pRet = configurarInterfaceDeRede(m_numeroSessao, m_codigoDeAtivacao, "");
            return pRet;
        }

        public IntPtr SAT_ConsultarNumeroSessao()
        {
            ConsultarNumeroSessao consultarNumeroSessao = (ConsultarNumeroSessao)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ConsultarNumeroSessao));
            // The second argument is always 0; no property feeds it.
            pRet = consultarNumeroSessao(m_numeroSessao, 0);
            return pRet;
        }

        public IntPtr SAT_ConsultarSAT()
        {
            ConsultarSAT consultarSAT = (ConsultarSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ConsultarSAT));
            pRet = consultarSAT(m_numeroSessao);
            return pRet;
        }

        public IntPtr SAT_ConsultarStatusOperacional()
        {
            ConsultarStatusOperacional consultarStatusOperacional = (ConsultarStatusOperacional)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ConsultarStatusOperacional));
            pRet = consultarStatusOperacional(m_numeroSessao, m_codigoDeAtivacao);
            return pRet;
        }

        public IntPtr SAT_DesligarSAT()
        {
            DesligarSAT desligarSAT = (DesligarSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(DesligarSAT));
            pRet = desligarSAT();
            return pRet;
        }

        public IntPtr SAT_DesbloquearSAT()
        {
            DesbloquearSAT desbloquearSAT = (DesbloquearSAT)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(DesbloquearSAT));
            pRet = desbloquearSAT(m_numeroSessao, m_codigoDeAtivacao);
            return pRet;
        }

        public IntPtr SAT_EnviarDadosVenda()
        {
            EnviarDadosVenda enviarDadosVenda = (EnviarDadosVenda)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(EnviarDadosVenda));
            // Sends m_dadosVenda, the same field that SAT_TesteFimAFim sends.
            pRet = enviarDadosVenda(m_numeroSessao, m_codigoDeAtivacao, m_dadosVenda);
            return pRet;
        }

        public IntPtr SAT_ExtrairLogs()
        {
            ExtrairLogs extrairLogs = (ExtrairLogs)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(ExtrairLogs));
            pRet = extrairLogs(m_numeroSessao, m_codigoDeAtivacao);
            return pRet;
        }

        public IntPtr SAT_TesteFimAFim()
        {
            TesteFimAFim testeFimAFim = (TesteFimAFim)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(TesteFimAFim));
            pRet = testeFimAFim(m_numeroSessao, m_codigoDeAtivacao, m_dadosVenda);
            return pRet;
        }

        public IntPtr SAT_TrocarCodigoDeAtivacao()
        {
            TrocarCodigoDeAtivacao trocarCodigoDeAtivacao = (TrocarCodigoDeAtivacao)Marshal.GetDelegateForFunctionPointer(clsSAT.intPtr, typeof(TrocarCodigoDeAtivacao));
            // Option is always 0 and both the new code and its confirmation are empty strings; no
            // property feeds them.
            pRet = trocarCodigoDeAtivacao(m_numeroSessao, m_codigoDeAtivacao, 0, "", "");
            return pRet;
        }
    }
}
