using System;
using System.IO;
using Digitalizador;
using Xunit;

namespace Tests.P026
{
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

        // Job: login by fingerprint. The model picks the reader; without one attached, its code and
        // message reach the login screen and the status is not OK, so it falls back to the password.
        [Theory]
        [InlineData("CONTROLID", "-2", "Nenhum Leitor Digital Encontrado !")]
        [InlineData("nitgen", "257", "Leitor biométrico não encontrado")]
        public void Executar_DispatchesByModel_AndReportsReader(string sModelo, string sCd, string sMsg)
        {
            Digital oDig = NovoDigital("[Digitalizador]\r\nModelo=" + sModelo + "\r\n");
            Assert.True(oDig.Ativo);
            Identificar(oDig);
            Assert.Equal(sCd, oDig.CdStatus);
            Assert.Equal(sMsg, oDig.MsgErro);
            Assert.Equal(clsPublicas.eStatus.None, oDig.Status);
            Assert.Equal("", oDig.Usuario);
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
