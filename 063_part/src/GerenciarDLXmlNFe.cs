/*
 * Obtains a captcha and then downloads an XML file through a backend chosen by the Gerenciadores
 * string; only FSIST has a backend. mCaptcha stores the captcha image path in CaptchaFile.
 * mDownLoad passes Captcha, ChaveAcesso and FileXML to a new FSist instance and, on success,
 * replaces FileXML with the path it returns. Each method returns false on failure and leaves a
 * "code|text" message in MsgErro.
 */
using System;
using System.IO;

public class GerenciarDLXmlNFe
{
    // ENum //
    public enum eGerenciadores { DEFAULT = 0, FSIST = 1 }
    // ENum //
    // Variaveis Privada //
    private string _Captcha;
    private string _CaptchaFile;
    private string _ChaveAcesso;
    private string _FileXML;
    private string _Gerenciadores;
    private string _MsgErro;
    // Variaveis Privada //

    public GerenciarDLXmlNFe()
    {
        this._Captcha = string.Empty;
        this._CaptchaFile = string.Empty;
        this._ChaveAcesso = string.Empty;
        this._FileXML = string.Empty;
        this._Gerenciadores = eGerenciadores.DEFAULT.ToString();
        // This message stays in place until mCaptcha or mDownLoad runs.
        this._MsgErro = "999999|Exception Program (Verificar Parametros)";
    }

    // Propriedades Publica //
    public string Captcha { set { this._Captcha = value; } }
    public string CaptchaFile { get { return this._CaptchaFile; } }
    public string ChaveAcesso { set { this._ChaveAcesso = value; } }
    public string FileXML { get { return this._FileXML; } set { this._FileXML = value; } }
    public string Gerenciadores { get { return this._Gerenciadores; } set { this._Gerenciadores = value; } }
    public string MsgErro { get { return this._MsgErro; } }
    // Propriedades Publica //

    public bool mCaptcha()
    {
        bool bRetorno = false;

        FSist objFSist;

        // Empty, unknown or null names fall back to DEFAULT, which has no backend, so they lead to
        // the -11 message below.
        eGerenciadores SGerenciadores = this.StrToEnumGerenciadores(Gerenciadores);

        if (SGerenciadores == eGerenciadores.FSIST)
        {
            try
            {
                objFSist = new FSist();
                // HTTPS is on only when a marker file with this name exists in the current working
                // directory.
                objFSist.Https = File.Exists("BaixarXMLNFe.https");
                objFSist.Licenca = "FSIST_LICENSE_PLACEHOLDER";

                bRetorno = objFSist.mCaptcha();

                if (bRetorno)
                {
                    // CaptchaFile changes only on success, so a failed call keeps the previous
                    // path.
                    this._CaptchaFile = objFSist.CaptchaFile.Trim();
                }

                // The backend's message is copied on success as well as on failure.
                this._MsgErro = objFSist.MsgErro;
            }
            catch (Exception)
            {
                this._MsgErro = "999999|";
            }
        }
        else
        {
            this._MsgErro = "-11|Gerenciador Nao Localizado";
        }

        return bRetorno;
    }

    public bool mDownLoad()
    {
        bool bRetorno = false;

        FSist objFSist;

        eGerenciadores SGerenciadores = this.StrToEnumGerenciadores(Gerenciadores);

        if (SGerenciadores == eGerenciadores.FSIST)
        {
            try
            {
                objFSist = new FSist();
                objFSist.Https = File.Exists("BaixarXMLNFe.https");
                objFSist.Licenca = "FSIST_LICENSE_PLACEHOLDER";
                objFSist.FileXML = this._FileXML;
                objFSist.Captcha = this._Captcha;
                objFSist.ChaveAcesso = this._ChaveAcesso;

                bRetorno = objFSist.mDownLoad();

                if (bRetorno)
                {
                    // On failure FileXML keeps the path the caller set.
                    this._FileXML = objFSist.FileXML.Trim();
                }

                this._MsgErro = objFSist.MsgErro;
            }
            catch (Exception)
            {
                this._MsgErro = "999999|";
            }
        }
        else
        {
            this._MsgErro = "-11|Gerenciador Nao Localizado";
        }

        return bRetorno;
    }

    private eGerenciadores StrToEnumGerenciadores(string sGerenciadores)
    {
        try
        {
            // Matching ignores case, so "fsist" gives FSIST, and Enum.Parse also accepts numeric
            // text, so "1" gives FSIST too.
            return (eGerenciadores)Enum.Parse(typeof(eGerenciadores), sGerenciadores, true);
        }
        catch (Exception)
        {
            return eGerenciadores.DEFAULT;
        }
    }
}
