// Stand-in for the FSist client, an outside licensed service that downloads NF-e XML by access
// key behind a captcha. Its licence check can't be had here, so, as a licence server stand-in,
// it always refuses: every call answers false with the refusal in MsgErro and fetches nothing.
// It holds only what 063 GerenciarDLXmlNFe calls.
public class FSist
{
    const string Recusada = "-1|Licenca recusada";

    public bool Https { get; set; }
    public string Licenca { get; set; }
    public string Captcha { get; set; }
    public string ChaveAcesso { get; set; }
    public string FileXML { get; set; } = "";
    public string CaptchaFile { get; private set; } = "";
    public string MsgErro { get; private set; } = "";

    public bool mCaptcha()
    {
        MsgErro = Recusada;
        return false;
    }

    public bool mDownLoad()
    {
        MsgErro = Recusada;
        return false;
    }
}
