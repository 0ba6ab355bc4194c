/*
 * These tests run CadastroCalreLia.exe with mono as a separate process inside a temporary folder.
 * The constructor creates that folder with a Calrelia subfolder and copies the exe into it. Rodar
 * starts the exe with the given arguments and returns its exit code and standard error. The laudo
 * test first starts a Calrelia service on a free port, then rewrites the exe's config to use that
 * port, and afterwards checks the figures in the HTML written next to Produto.xml. Dispose stops
 * the service, if one was started, and deletes the folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using CadastroCalreLia;
using Xunit;

namespace Tests.P006
{
    /// <summary>
    /// CadastroCalreLia.exe as 060 ClassRemota.LaudoCalrelia runs it: from the working folder, with Calrelia\Produto.xml
    /// and "laudo"; its .config points the Calrelia endpoint at the stand-in.
    /// </summary>
    public class LaudoStartTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new instance for each test, so each test gets a folder of its own, and
        /// Dispose removes it.
        /// </summary>
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "laudo_" + Guid.NewGuid().ToString("N"));
        Process oCalrelia;

        public LaudoStartTests()
        {
            Directory.CreateDirectory(Path.Combine(sPasta, "Calrelia"));
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CadastroCalreLia.exe"), Path.Combine(sPasta, "CadastroCalreLia.exe"));
        }

        public void Dispose()
        {
            // Only the laudo test sets oCalrelia. The service is killed, and the test waits up to
            // five seconds for it to exit before the folder is deleted.
            if (oCalrelia != null) { oCalrelia.Kill(); oCalrelia.WaitForExit(5000); }
            Directory.Delete(sPasta, true);
        }

        int Rodar(string sArgumentos, out string sErro)
        {
            // The working directory is the temporary folder, so relative paths such as
            // Calrelia\Produto.xml resolve inside it.
            var oInfo = new ProcessStartInfo("mono", "CadastroCalreLia.exe " + sArgumentos) { UseShellExecute = false, WorkingDirectory = sPasta, RedirectStandardError = true };
            // Only the exe is copied, so MONO_PATH lets mono load the other assemblies from the
            // test output folder.
            oInfo.EnvironmentVariables["MONO_PATH"] = AppDomain.CurrentDomain.BaseDirectory;
            using (var oExe = Process.Start(oInfo))
            {
                // Standard error is read to the end before WaitForExit, so a full redirected pipe
                // cannot block the child while the test waits for it.
                sErro = oExe.StandardError.ReadToEnd();
                oExe.WaitForExit();
                return oExe.ExitCode;
            }
        }

        // Job: the products the store sends are compared with the service's classification, and the laudo
        // (Produto.xml.html) counts what came back and what differs.
        [Fact]
        public void Laudo_ComparaOsProdutosComOServico()
        {
            // The service knows product 1's EAN with the same NCM but a different CST, ICMS rate
            // and PIS/COFINS codes, and does not know product 2's EAN. This is what makes the
            // assertions expect 2 sent, 1 returned and 50,00% not returned.
            File.WriteAllText(Path.Combine(sPasta, "calrelia.xml"), "<Calrelia><Cliente CNPJ=\"12345678000190\"/>"
                + "<Produto EAN=\"7891234567895\" NCM=\"30049099\" CST=\"060\" pICMS=\"0\" CSTPISCOFINSEntrada=\"70\" CSTPISCOFINSSaida=\"04\"/></Calrelia>");
            oCalrelia = Tests.P027.DistNfeStartTests.Servico("Calrelia", Path.Combine(sPasta, "calrelia.xml"), out int iPorta);
            File.WriteAllText(Path.Combine(sPasta, "CadastroCalreLia.exe.config"), File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CadastroCalreLia.exe") + ".config").Replace("127.0.0.1:8795", "127.0.0.1:" + iPorta));
            string sArquivo = Path.Combine(sPasta, "Calrelia", "Produto.xml");
            // UTF8Encoding(true) writes a byte order mark. Product 2 carries only an ID, an EAN
            // and an NCM.
            File.WriteAllText(sArquivo, "<?xml version=\"1.0\" standalone=\"yes\"?>\n<EnvioDados>\n<Cabecalho>\n<CNPJ>12345678000190</CNPJ>\n<UF>SP</UF>\n<CRT>3</CRT>\n<tpConsulta>2</tpConsulta>\n<versao>2.0</versao>\n</Cabecalho>\n"
                + "<Produto>\n<ID>1</ID>\n<EAN>7891234567895</EAN>\n<descricao>DIPIRONA</descricao>\n<CSTCSOSN>000</CSTCSOSN>\n<pICMS>18.0000</pICMS>\n<NCM>30049099</NCM>\n<CSTPISCOFINSEntrada>50</CSTPISCOFINSEntrada>\n<CSTPISCOFINSSaida>01</CSTPISCOFINSSaida>\n</Produto>\n"
                + "<Produto>\n<ID>2</ID>\n<EAN>7890000000024</EAN>\n<NCM>30049099</NCM>\n</Produto>\n</EnvioDados>\n", new System.Text.UTF8Encoding(true));

            // The file path is quoted because the temporary folder path may contain spaces.
            Assert.Equal(0, Rodar("\"" + sArquivo + "\" laudo", out string sErro));

            string sLaudo = File.ReadAllText(sArquivo + ".html");
            Assert.Contains("<td>DescCRT</td><td>Regime Normal</td>", sLaudo);
            Assert.Contains("<td>TotEnv</td><td>2</td>", sLaudo);
            Assert.Contains("<td>TotRet</td><td>1</td>", sLaudo);
            Assert.Contains("<td>TotProdNaoRetPerc</td><td>50,00</td>", sLaudo);
            // Both sides give NCM 30049099, so this flag is 0, while the ICMS rate (18 sent, 0
            // returned) and the PIS/COFINS codes differ and their flags are 1.
            Assert.Contains("<td>IndNCM</td><td>0</td>", sLaudo);
            Assert.Contains("<td>IndICMSMenor</td><td>1</td>", sLaudo);
            Assert.Contains("<td>IndPisCofinsMaior</td><td>1</td>", sLaudo);
        }

        // Without the file or the "laudo" argument it stops with its message, exit code 1 and no laudo.
        [Fact]
        public void SemArgumentoOuArquivo_Falha()
        {
            Assert.Equal(1, Rodar("", out string sErro));
            Assert.Contains("Uso: CadastroCalreLia", sErro);
            // The Calrelia subfolder is still empty here, so the relative path names a file that
            // does not exist.
            Assert.Equal(1, Rodar("\"Calrelia\\Produto.xml\" laudo", out sErro));
            Assert.Contains("Arquivo não encontrado", sErro);
            // No file at all in Calrelia means no Produto.xml.html laudo was written.
            Assert.Empty(Directory.GetFiles(Path.Combine(sPasta, "Calrelia")));
        }
    }
}
