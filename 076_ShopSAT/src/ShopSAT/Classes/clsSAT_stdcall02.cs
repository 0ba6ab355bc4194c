/*
 * Implements the same ISATSAT and ISATModelo members as clsSAT_stdcall, but forwards each SAT_
 * call straight to static methods on stdcall02 instead of building delegates at run time. The
 * property setters store the session number, activation code, CNPJs and sale or cancellation data.
 * Each SAT_ method passes those stored values through and returns the native pointer unchanged,
 * without keeping it. No module is loaded here: CarregarBiblioteca reports success without doing
 * anything.
 */
using System;

namespace ShopSAT.Classes
{
    public class clsSAT_stdcall02 : ISATSAT, ISATModelo
    {
        private string m_assinaturaCNPJs;

        private string m_chave;

        private string m_codigoDeAtivacao;

        private int m_cUFSAT;

        private string m_dadosCancelamento;

        private string m_dadosVenda;

        private string m_DLLName;

        private string m_EMITCNPJ;

        private IntPtr m_hModule;

        private int m_numeroSessao;

        private string m_SHCNPJ;

        private int m_subComando;

        /// <summary>
        /// Setters only store values for the SAT_ methods to read later; a value stays in effect
        /// until set again.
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
        /// Always returns IntPtr.Zero, because only the constructor assigns m_hModule.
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

        public clsSAT_stdcall02()
        {
            m_hModule = IntPtr.Zero;
            m_DLLName = string.Empty;
        }

        /// <summary>
        /// Always returns true and loads nothing, so a caller that checks the result goes straight
        /// on to the SAT_ calls.
        /// </summary>
        public bool CarregarBiblioteca()
        {
            return true;
        }

        public IntPtr SAT_AssociarAssinatura()
        {
            // Concatenates m_SHCNPJ and m_EMITCNPJ with no separator, so "11" and "22" become
            // "1122"; a null field counts as empty.
            return stdcall02.AssociarAssinatura(m_numeroSessao, m_codigoDeAtivacao, m_SHCNPJ + m_EMITCNPJ, m_assinaturaCNPJs);
        }

        public IntPtr SAT_AtualizarSoftwareSAT()
        {
            return stdcall02.AtualizarSoftwareSAT(m_numeroSessao, m_codigoDeAtivacao);
        }

        public IntPtr SAT_AtivarSAT()
        {
            // Sends m_EMITCNPJ alone, together with subComando and cUFSAT.
            return stdcall02.AtivarSAT(m_numeroSessao, m_subComando, m_codigoDeAtivacao, m_EMITCNPJ, m_cUFSAT);
        }

        public IntPtr SAT_BloquearSAT()
        {
            return stdcall02.BloquearSAT(m_numeroSessao, m_codigoDeAtivacao);
        }

        public IntPtr SAT_CancelarUltimaVenda()
        {
            return stdcall02.CancelarUltimaVenda(m_numeroSessao, m_codigoDeAtivacao, m_chave, m_dadosCancelamento);
        }

        public IntPtr SAT_ComunicarCertificadoICPBRASIL()
        {
            // The certificate argument comes from m_assinaturaCNPJs, so assinaturaCNPJs must hold
            // the certificate before this call.
            return stdcall02.ComunicarCertificadoICPBRASIL(m_numeroSessao, m_codigoDeAtivacao, m_assinaturaCNPJs);
        }

        public IntPtr SAT_ConfigurarInterfaceDeRede()
        {
            // The configuration argument is always an empty string.
            return stdcall02.ConfigurarInterfaceDeRede(m_numeroSessao, m_codigoDeAtivacao, "");
        }

        public IntPtr SAT_ConsultarNumeroSessao()
        {
            // The second argument is always 0.
            return stdcall02.ConsultarNumeroSessao(m_numeroSessao, 0);
        }

        public IntPtr SAT_ConsultarSAT()
        {
            return stdcall02.ConsultarSAT(m_numeroSessao);
        }

        public IntPtr SAT_ConsultarStatusOperacional()
        {
            return stdcall02.ConsultarStatusOperacional(m_numeroSessao, m_codigoDeAtivacao);
        }

        public IntPtr SAT_DesligarSAT()
        {
            // Sends no session number or activation code.
            return stdcall02.DesligarSAT();
        }

        public IntPtr SAT_DesbloquearSAT()
        {
            return stdcall02.DesbloquearSAT(m_numeroSessao, m_codigoDeAtivacao);
        }

        public IntPtr SAT_EnviarDadosVenda()
        {
            return stdcall02.EnviarDadosVenda(m_numeroSessao, m_codigoDeAtivacao, m_dadosVenda);
        }

        public IntPtr SAT_ExtrairLogs()
        {
            return stdcall02.ExtrairLogs(m_numeroSessao, m_codigoDeAtivacao);
        }

        public IntPtr SAT_TesteFimAFim()
        {
            return stdcall02.TesteFimAFim(m_numeroSessao, m_codigoDeAtivacao, m_dadosVenda);
        }

        public IntPtr SAT_TrocarCodigoDeAtivacao()
        {
            // Option is always 0, and the new code and its confirmation are empty strings.
            return stdcall02.TrocarCodigoDeAtivacao(m_numeroSessao, m_codigoDeAtivacao, 0, "", "");
        }
    }
}
