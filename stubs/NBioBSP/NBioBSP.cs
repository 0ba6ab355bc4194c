// Stand-in for the NITGEN NBioBSP fingerprint SDK and its reader, which this machine does not
// have. It holds only what 064 clsNETGIN calls. The finger on the reader is the text of the file
// NBioBSP.dedo beside the program (none while the file is missing or empty); a capture or an
// enrolment gives a record of that finger. The search engine keeps the records added under their
// user id in memory, saved to and loaded from the template file the program names (one
// "id<TAB>finger id<TAB>sample<TAB>finger" a line), identifies a finger back to its id, and answers
// "not found" for a finger not enrolled.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace NITGEN.SDK.NBioBSP
{
    public class NBioAPI
    {
        private const uint SemDedo = 0x0201;
        private const uint NaoEncontrada = 0x0202;
        // The code clsNETGIN takes, beside NONE, as "the user had nothing to remove".
        private const uint UsuarioSemDigital = 777;

        public class Type
        {
            public class HFIR
            {
                internal string Dedo;
            }

            public class VERSION
            {
            }
        }

        public static class Error
        {
            public const uint NONE = 0;

            public static string GetErrorDescription(uint code)
            {
                switch (code)
                {
                    case NONE: return "Sem erro";
                    case SemDedo: return "Nenhum dedo no leitor";
                    case NaoEncontrada: return "Digital não encontrada";
                    case UsuarioSemDigital: return "Usuário sem digital cadastrada";
                    default: return "Erro do leitor (" + code + ")";
                }
            }
        }

        // The finger on the reader, beside the program.
        private static uint Ler(out Type.HFIR fir)
        {
            string sArquivo = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NBioBSP.dedo");
            string sDedo = File.Exists(sArquivo) ? File.ReadAllText(sArquivo).Trim() : "";
            fir = sDedo == "" ? null : new Type.HFIR { Dedo = sDedo };
            return fir == null ? SemDedo : Error.NONE;
        }

        public uint OpenDevice(int deviceId)
        {
            return Error.NONE;
        }

        public uint CloseDevice(int deviceId)
        {
            return Error.NONE;
        }

        public uint Enroll(out Type.HFIR fir, object payload)
        {
            return Ler(out fir);
        }

        public uint Capture(out Type.HFIR fir)
        {
            return Ler(out fir);
        }

        public uint GetVersion(out Type.VERSION version)
        {
            version = new Type.VERSION();
            return Error.NONE;
        }

        public class NSearch
        {
            public struct FP_INFO
            {
                public uint ID;
                public byte FingerID;
                public byte SampleNumber;
            }

            private readonly List<KeyValuePair<FP_INFO, string>> _lDigitais = new List<KeyValuePair<FP_INFO, string>>();

            public NSearch(NBioAPI api)
            {
            }

            public uint InitEngine()
            {
                return Error.NONE;
            }

            public uint ClearDB()
            {
                _lDigitais.Clear();
                return Error.NONE;
            }

            public uint LoadDBFromFile(string fileName)
            {
                foreach (string[] aCampos in File.ReadAllLines(fileName).Select(s => s.Split('\t')).Where(a => a.Length == 4))
                    _lDigitais.Add(new KeyValuePair<FP_INFO, string>(new FP_INFO { ID = uint.Parse(aCampos[0]), FingerID = byte.Parse(aCampos[1]), SampleNumber = byte.Parse(aCampos[2]) }, aCampos[3]));
                return Error.NONE;
            }

            public uint SaveDBToFile(string fileName)
            {
                File.WriteAllLines(fileName, _lDigitais.Select(x => x.Key.ID + "\t" + x.Key.FingerID + "\t" + x.Key.SampleNumber + "\t" + x.Value).ToArray());
                return Error.NONE;
            }

            // The record is one finger (finger id 1) in one sample.
            public uint AddFIR(Type.HFIR fir, uint userId, out FP_INFO[] info)
            {
                info = new FP_INFO[] { new FP_INFO { ID = userId, FingerID = 1, SampleNumber = 0 } };
                _lDigitais.Add(new KeyValuePair<FP_INFO, string>(info[0], fir.Dedo));
                return Error.NONE;
            }

            public uint RemoveUser(uint userId)
            {
                return _lDigitais.RemoveAll(x => x.Key.ID == userId) > 0 ? Error.NONE : UsuarioSemDigital;
            }

            public uint RemoveData(uint userId, byte fingerId, byte sampleNumber)
            {
                return _lDigitais.RemoveAll(x => x.Key.ID == userId && x.Key.FingerID == fingerId && x.Key.SampleNumber == sampleNumber) > 0 ? Error.NONE : UsuarioSemDigital;
            }

            public uint IdentifyData(Type.HFIR fir, int securityLevel, out FP_INFO info)
            {
                info = _lDigitais.FirstOrDefault(x => x.Value == fir.Dedo).Key;
                return _lDigitais.Any(x => x.Value == fir.Dedo) ? Error.NONE : NaoEncontrada;
            }
        }
    }
}
