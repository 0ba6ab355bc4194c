using Xunit;

namespace Tests.P063
{
    public class GerenciarDLXmlNFeTests
    {
        // Job: captcha, then download by access key through FSist. Its licence is refused, so
        // both steps fail with the provider's message and keep the caller's file name.
        [Fact]
        public void FSist_CaptchaAndDownload_StopAtTheLicence()
        {
            var dl = new GerenciarDLXmlNFe { Gerenciadores = "fsist", FileXML = "nfe.xml" };
            Assert.False(dl.mCaptcha());
            Assert.Equal("", dl.CaptchaFile);
            Assert.StartsWith("-1|", dl.MsgErro);

            dl.Captcha = "X7K2";
            dl.ChaveAcesso = "35240134028316000103550010000012341000012345";
            Assert.False(dl.mDownLoad());
            Assert.Equal("nfe.xml", dl.FileXML);
            Assert.StartsWith("-1|", dl.MsgErro);
        }

        // An unknown or default manager name reaches no provider.
        [Theory]
        [InlineData("DEFAULT")]
        [InlineData("outro")]
        public void UnknownManager_IsNotFound(string nome)
        {
            var dl = new GerenciarDLXmlNFe { Gerenciadores = nome };
            Assert.False(dl.mCaptcha());
            Assert.Equal("-11|Gerenciador Nao Localizado", dl.MsgErro);
            Assert.False(dl.mDownLoad());
            Assert.Equal("-11|Gerenciador Nao Localizado", dl.MsgErro);
        }
    }
}
