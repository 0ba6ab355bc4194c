// Stand-in for the NITGEN NBioBSP fingerprint SDK, a vendor library and reader this machine does
// not have. It holds only what 064 clsNETGIN calls. No reader or engine is present here, so every
// call answers with one "no device" code and clsNETGIN reports it through its own error path.
namespace NITGEN.SDK.NBioBSP
{
    public class NBioAPI
    {
        private const uint SemDispositivo = 0x0101;

        public class Type
        {
            public class HFIR
            {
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
                return code == NONE ? "Sem erro" : "Leitor biométrico não encontrado";
            }
        }

        public uint OpenDevice(int deviceId)
        {
            return SemDispositivo;
        }

        public uint CloseDevice(int deviceId)
        {
            return SemDispositivo;
        }

        public uint Enroll(out Type.HFIR fir, object payload)
        {
            fir = null;
            return SemDispositivo;
        }

        public uint Capture(out Type.HFIR fir)
        {
            fir = null;
            return SemDispositivo;
        }

        public uint GetVersion(out Type.VERSION version)
        {
            version = new Type.VERSION();
            return SemDispositivo;
        }

        public class NSearch
        {
            public struct FP_INFO
            {
                public uint ID;
                public byte FingerID;
                public byte SampleNumber;
            }

            public NSearch(NBioAPI api)
            {
            }

            public uint InitEngine()
            {
                return SemDispositivo;
            }

            public uint ClearDB()
            {
                return SemDispositivo;
            }

            public uint LoadDBFromFile(string fileName)
            {
                return SemDispositivo;
            }

            public uint SaveDBToFile(string fileName)
            {
                return SemDispositivo;
            }

            public uint AddFIR(Type.HFIR fir, uint userId, out FP_INFO[] info)
            {
                info = new FP_INFO[0];
                return SemDispositivo;
            }

            public uint RemoveUser(uint userId)
            {
                return SemDispositivo;
            }

            public uint RemoveData(uint userId, byte fingerId, byte sampleNumber)
            {
                return SemDispositivo;
            }

            public uint IdentifyData(Type.HFIR fir, int securityLevel, out FP_INFO info)
            {
                info = new FP_INFO();
                return SemDispositivo;
            }
        }
    }
}
