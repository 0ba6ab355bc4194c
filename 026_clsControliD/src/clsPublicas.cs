using System;

namespace Digitalizador
{
    // Estado compartilhado entre a fachada Digital, o login (021) e os leitores (iDBio).
    public class clsPublicas
    {
        public enum eFuncoes
        {
            Identificar,
            Cadastrar
        }

        public enum eStatus
        {
            None,
            OK,
            NaoCadastrado,
            NoIDs,
            DigScan,
            NoScan
        }

        // Leitores atendidos; o nome vem do Modelo configurado.
        public enum eDigitalizadores { DEFAULT = 0, CONTROLID = 1, NITGEN = 2 }

        public static Boolean _Admin;
        public static eStatus _Status = eStatus.None;
    }
}
