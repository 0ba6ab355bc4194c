/*
 * Shared helpers: enums that select the lookup function and the integration, a static form slot,
 * and an accent stripper that swaps each accented letter for the plain letter at the same
 * position.
 */
using System;
using System.Windows.Forms;

namespace clsCorreios.Classes
{
    public class clsPublicas
    {
        public enum enumFuncoes
        {
            CEP = 0,
            Rastreio = 1
        }

        // The e-commerce screens name the same SIGEP web service viaSIGEP and clsWS_DIRETO.
        public enum enumIntegracoes { SIGEP = 0, viaSIGEP = SIGEP, clsWS_DIRETO = SIGEP }

        public static Form wTela = null;

        public static string SemAcento(string sString)
        {
            int posicao;
            int indice;
            // Both tables hold 50 characters, and each index in comAcento pairs with the same
            // index in semAcento.
            var comAcento = "ÁÉÍÓÚáéíóúÀÈÌÒÙàèìòùÂÊÎÔÛâêîôûÄËÏÖÜäëïöüÃÕãõÇçÑñºª";
            var semAcento = "AEIOUaeiouAEIOUaeiouAEIOUaeiouAEIOUaeiouAOaoCcNnoa";

            posicao = 1;
            for (; !(posicao > sString.Length); posicao++)
            {
                indice = comAcento.IndexOf(sString[posicao - 1]);
                if (indice > -1)
                {
                    // Replace swaps every occurrence at once and keeps the length, so the loop
                    // bound stays valid; "Ação" becomes "Acao".
                    sString = sString.Replace(comAcento[indice], semAcento[indice]);
                }
            }

            return sString;
        }
    }
}
