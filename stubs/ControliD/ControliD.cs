// Stand-in for the Control iD iDBio fingerprint SDK and its reader, which this machine does not
// have. It holds only what 026 iDBio calls. The finger on the reader is the text of the file
// ControliD.dedo beside the program (none while the file is missing or empty); the templates the
// reader holds are kept in ControliD.digitais beside it, one "id<TAB>finger" a line, so they stay
// across runs as on the reader. A finger is enrolled under the id given, identified back to that
// id, and a finger not enrolled is answered "not found".
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace ControliD
{
    public enum RetCode
    {
    }

    public class CIDBio
    {
        private const RetCode Sucesso = (RetCode)0;
        private const RetCode SemDedo = (RetCode)(-6);
        private const RetCode JaCadastrada = (RetCode)(-9);
        private const RetCode NaoCadastrada = (RetCode)(-18);

        private static string Arquivo(string sExtensao)
        {
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ControliD." + sExtensao);
        }

        // The finger on the reader, or null when none is presented.
        private static string Dedo()
        {
            string sDedo = File.Exists(Arquivo("dedo")) ? File.ReadAllText(Arquivo("dedo")).Trim() : "";
            return sDedo == "" ? null : sDedo;
        }

        private static Dictionary<long, string> Digitais()
        {
            var oDigitais = new Dictionary<long, string>();
            if (File.Exists(Arquivo("digitais")))
                foreach (string sLinha in File.ReadAllLines(Arquivo("digitais")).Where(s => s.Contains("\t")))
                    oDigitais[long.Parse(sLinha.Substring(0, sLinha.IndexOf('\t')))] = sLinha.Substring(sLinha.IndexOf('\t') + 1);
            return oDigitais;
        }

        private static void Gravar(Dictionary<long, string> oDigitais)
        {
            File.WriteAllLines(Arquivo("digitais"), oDigitais.Select(x => x.Key + "\t" + x.Value).ToArray());
        }

        public static RetCode Init()
        {
            return Sucesso;
        }

        public static RetCode Terminate()
        {
            return Sucesso;
        }

        public static string GetErrorMessage(RetCode ret)
        {
            switch ((int)ret)
            {
                case (int)SemDedo: return "Nenhum dedo no leitor";
                case (int)JaCadastrada: return "Digital já cadastrada";
                case (int)NaoCadastrada: return "Digital não cadastrada";
                default: return "Erro do leitor (" + (int)ret + ")";
            }
        }

        public RetCode DeleteAllTemplates()
        {
            Gravar(new Dictionary<long, string>());
            return Sucesso;
        }

        public RetCode DeleteTemplate(long id)
        {
            var oDigitais = Digitais();
            if (!oDigitais.Remove(id))
                return NaoCadastrada;
            Gravar(oDigitais);
            return Sucesso;
        }

        public RetCode CaptureAndIdentify(out long id, out int score, out int quality)
        {
            id = 0;
            score = 0;
            quality = 0;
            string sDedo = Dedo();
            if (sDedo == null)
                return SemDedo;
            var oAchada = Digitais().Where(x => x.Value == sDedo).ToList();
            if (oAchada.Count == 0)
                return NaoCadastrada;
            id = oAchada[0].Key;
            return Sucesso;
        }

        public RetCode CaptureAndEnroll(long id)
        {
            string sDedo = Dedo();
            if (sDedo == null)
                return SemDedo;
            var oDigitais = Digitais();
            if (oDigitais.Any(x => x.Value == sDedo && x.Key != id))
                return JaCadastrada;
            oDigitais[id] = sDedo;
            Gravar(oDigitais);
            return Sucesso;
        }

        public RetCode GetTemplateIDs(out long[] ids)
        {
            ids = Digitais().Keys.ToArray();
            return Sucesso;
        }
    }
}
