/*
 * Holds one transaction's settings as public fields: an address, request and response paths, a
 * transaction file name, a timeout and access values. The constructor sets every string field to
 * empty.
 */
namespace clsTEF
{
    public class clsTransacao
    {
        public string URL;
        public string sPathReq;
        public string sPathResp;
        public string sFileTrn;
        public int iTimeOut;
        public string ApiAccessKey;
        public string mediatorAccountId;
        public string SecretKey;
        public bool bLeuBanco;

        public clsTransacao()
        {
            URL = string.Empty;
            sPathReq = string.Empty;
            sPathResp = string.Empty;
            sFileTrn = string.Empty;

            ApiAccessKey = string.Empty;
            mediatorAccountId = string.Empty;
            SecretKey = string.Empty;
            // The default timeout is 90. No unit is fixed here.
            iTimeOut = 90;
            bLeuBanco = false;
        }
    }
}
