/*
 * Declares the SAT library's exports as static extern methods that P/Invoke binds with the stdcall
 * convention, so each call goes straight into SAT.dll. The library is loaded on the first call to
 * any of them, and a missing file or export shows up only then, as DllNotFoundException or
 * EntryPointNotFoundException. Every method hands back the library's result pointer untouched as
 * an IntPtr.
 */
using System;
using System.Runtime.InteropServices;

namespace ShopSAT.Classes
{
    /// <summary>
    /// The SAT library's exports bound at compile time (stdcall), for clsSAT_stdcall02.
    /// </summary>
    internal static class stdcall02
    {
        /// <summary>
        /// Windows finds this name by its DLL search order. Every import below shares it, so one
        /// change here moves them all.
        /// </summary>
        private const string cstDLL = "SAT.dll";

        /// <summary>
        /// No CharSet is given, so each string argument is marshaled as a null-terminated ANSI
        /// string in the system code page. Characters that code page cannot hold are mapped or
        /// replaced, not rejected.
        /// </summary>
        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr AssociarAssinatura(int numeroSessao, string codigoDeAtivacao, string CNPJvalue, string assinaturaCNPJs);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr AtivarSAT(int numeroSessao, int subComando, string codigoDeAtivacao, string CNPJ, int cUF);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr AtualizarSoftwareSAT(int numeroSessao, string codigoDeAtivacao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr BloquearSAT(int numeroSessao, string codigoDeAtivacao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr CancelarUltimaVenda(int numeroSessao, string codigoDeAtivacao, string chave, string dadosCancelamento);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ComunicarCertificadoICPBRASIL(int numeroSessao, string codigoDeAtivacao, string certificado);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ConfigurarInterfaceDeRede(int numeroSessao, string codigoDeAtivacao, string dadosConfiguracao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ConsultarNumeroSessao(int numeroSessao, int cNumeroDeSessao);

        /// <summary>
        /// The result stays an IntPtr because, with a string return type, the marshaller would copy
        /// the text and then free the native buffer with CoTaskMemFree.
        /// </summary>
        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ConsultarSAT(int numeroSessao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ConsultarStatusOperacional(int numeroSessao, string codigoDeAtivacao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr DesbloquearSAT(int numeroSessao, string codigoDeAtivacao);

        /// <summary>
        /// This is the only import with no parameters; unlike the others, it takes no session
        /// number.
        /// </summary>
        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr DesligarSAT();

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr EnviarDadosVenda(int numeroSessao, string codigoDeAtivacao, string dadosVenda);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr ExtrairLogs(int numeroSessao, string codigoDeAtivacao);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr TesteFimAFim(int numeroSessao, string codigoDeAtivacao, string dadosVenda);

        [DllImport(cstDLL, CallingConvention = CallingConvention.StdCall)]
        public static extern IntPtr TrocarCodigoDeAtivacao(int numeroSessao, string codigoDeAtivacao, int opcao, string novoCodigo, string confNovoCodigo);
    }
}
