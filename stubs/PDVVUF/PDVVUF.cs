// Stand-in for the PDVVUF library, which gives the point of sale and the notes the texts a state
// (UF) asks printed on its fiscal documents: the MD5 law's message, the state's note message, the
// tax message and the message type. The texts are the store's own settings: PDVVUF.INI in the
// program's folder, one section per UF, one key per function (MD5, fUF, MSG_TRIBUTARIA, TipoMsg).
// A state or function it holds no text for gives "".
using System;
using System.IO;

namespace PDVVUF
{
    public enum eFuncao { MD5, fUF, MSG_TRIBUTARIA, TipoMsg }

    public class clsPDVVUF
    {
        public string Executar(eFuncao funcao, string uf, string parametro)
        {
            string arquivo = Path.Combine(Directory.GetCurrentDirectory(), "PDVVUF.INI");
            if (!File.Exists(arquivo)) return "";
            string secao = null;
            foreach (string linha in File.ReadAllLines(arquivo))
            {
                string l = linha.Trim();
                if (l.StartsWith("[") && l.EndsWith("]")) { secao = l.Substring(1, l.Length - 2).Trim(); continue; }
                int igual = l.IndexOf('=');
                if (igual > 0 && string.Equals(secao, (uf ?? "").Trim(), StringComparison.OrdinalIgnoreCase)
                    && string.Equals(l.Substring(0, igual).Trim(), funcao.ToString(), StringComparison.OrdinalIgnoreCase))
                    return l.Substring(igual + 1).Trim();
            }
            return "";
        }

        public string GetRetorno(eFuncao funcao, string uf, string parametro) { ultimaUf = uf; return Executar(funcao, uf, parametro); }

        private string ultimaUf = "";

        // The state's note message (fUF) of the last state asked, which the point of sale shows once its terminal passes.
        public string MensagemObrigatoria => Executar(eFuncao.fUF, ultimaUf, "");
    }
}
