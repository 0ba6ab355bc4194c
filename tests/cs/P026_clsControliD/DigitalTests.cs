using System;
using System.IO;
using Digitalizador;
using Xunit;

namespace Tests.P026
{
    // The readers' files beside the program are shared: these classes run one after the other.
    [Collection("Leitores")]
    public class DigitalTests
    {
        // Digital reads its model from online.ini in the working folder when it is created, as the
        // login screen creates it.
        private static Digital NovoDigital(string sIni)
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            if (sIni != null) File.WriteAllText(Path.Combine(dir, "online.ini"), sIni);
            string sAtual = Environment.CurrentDirectory;
            try
            {
                Environment.CurrentDirectory = dir;
                return new Digital();
            }
            finally
            {
                Environment.CurrentDirectory = sAtual;
                Directory.Delete(dir, true);
            }
        }

        private static void Identificar(Digital oDig)
        {
            oDig.Funcao = clsPublicas.eFuncoes.Identificar.ToString();
            oDig.FileDB = "";
            oDig.Terminal = "";
            oDig.Usuario = "";
            oDig.Executar();
        }

        // Job: login by fingerprint. The model picks the reader; with nothing enrolled (Control iD) or
        // no finger on the reader (NITGEN), its code and message reach the login screen and the status
        // is not OK, so it falls back to the password.
        [Theory]
        [InlineData("CONTROLID", "-50", "[clsControliD.Identificar] \nNenhuma Digital Cadastrada", clsPublicas.eStatus.NaoCadastrado)]
        [InlineData("nitgen", "513", "Nenhum dedo no leitor", clsPublicas.eStatus.None)]
        public void Executar_DispatchesByModel_AndReportsReader(string sModelo, string sCd, string sMsg, clsPublicas.eStatus eStatus)
        {
            Digital oDig = NovoDigital("[Digitalizador]\r\nModelo=" + sModelo + "\r\n");
            Assert.True(oDig.Ativo);
            Identificar(oDig);
            Assert.Equal(sCd, oDig.CdStatus);
            Assert.Equal(sMsg, oDig.MsgErro);
            Assert.Equal(eStatus, oDig.Status);
            Assert.Equal("", oDig.Usuario);
        }

        // Job: enrolment and login over the NITGEN reader (064): the finger on the reader is enrolled
        // under the user's code, identified back to it, and a finger not enrolled is refused.
        [Fact]
        public void Nitgen_EnrolsAndIdentifiesTheFinger()
        {
            string sDedo = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NBioBSP.dedo");
            string sPasta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(sPasta);
            try
            {
                File.WriteAllText(sDedo, "polegar direito");
                Digital oDig = NovoDigital("[Digitalizador]\r\nModelo=NITGEN\r\n");
                oDig.Funcao = clsPublicas.eFuncoes.Cadastrar.ToString();
                oDig.FileDB = Path.Combine(sPasta, "Digitais.fdb");
                oDig.Usuario = "42";
                oDig.Executar();
                Assert.Equal("", oDig.MsgErro);

                oDig.Funcao = clsPublicas.eFuncoes.Identificar.ToString();
                oDig.Usuario = "";
                oDig.Executar();
                Assert.Equal(clsPublicas.eStatus.OK, oDig.Status);
                Assert.Equal("42", oDig.Usuario);

                File.WriteAllText(sDedo, "indicador esquerdo");
                oDig.Usuario = "";
                oDig.Executar();
                Assert.Equal(clsPublicas.eStatus.None, oDig.Status);
                Assert.Equal("", oDig.Usuario);
                Assert.Equal("Digital não encontrada", oDig.MsgErro);
            }
            finally
            {
                File.Delete(sDedo);
                Directory.Delete(sPasta, true);
            }
        }

        [Fact]
        public void SemModelo_NaoAtivo()
        {
            Assert.False(NovoDigital(null).Ativo);
            Assert.False(NovoDigital("[Digitalizador]\r\nModelo=\r\n").Ativo);
        }

        [Fact]
        public void ModeloDesconhecido_ReportsNotFound()
        {
            Digital oDig = NovoDigital("[Digitalizador]\r\nModelo=XPTO\r\n");
            Assert.True(oDig.Ativo);
            Identificar(oDig);
            Assert.Equal("-11", oDig.CdStatus);
            Assert.Equal("Digitalizador Nao Localizado (XPTO)", oDig.MsgErro);
            Assert.NotEqual(clsPublicas.eStatus.OK, oDig.Status);
        }
    }
}
