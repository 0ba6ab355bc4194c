// Stand-in for the Control iD iDBio fingerprint SDK, a vendor library and reader this machine does
// not have. It holds only what 026 iDBio calls. No reader is attached here, so every call answers
// -2, the code iDBio reports as "no reader found", and iDBio takes its own error path.
namespace ControliD
{
    public enum RetCode
    {
    }

    public class CIDBio
    {
        private const RetCode SemLeitor = (RetCode)(-2);

        public static RetCode Init()
        {
            return SemLeitor;
        }

        public static RetCode Terminate()
        {
            return SemLeitor;
        }

        public static string GetErrorMessage(RetCode ret)
        {
            return "Leitor biométrico não encontrado";
        }

        public RetCode DeleteAllTemplates()
        {
            return SemLeitor;
        }

        public RetCode DeleteTemplate(long id)
        {
            return SemLeitor;
        }

        public RetCode CaptureAndIdentify(out long id, out int score, out int quality)
        {
            id = 0;
            score = 0;
            quality = 0;
            return SemLeitor;
        }

        public RetCode CaptureAndEnroll(long id)
        {
            return SemLeitor;
        }

        public RetCode GetTemplateIDs(out long[] ids)
        {
            ids = new long[0];
            return SemLeitor;
        }
    }
}
