/*
 * Runs DistNfe.exe under mono as a separate process in a fresh temporary folder and reads its exit
 * code and error output. The web service it calls is a helper process started with dotnet on a
 * free loopback port; the port reaches the program through the WSSEFAZ_SERVIDOR environment
 * variable. Notes are written as XML files into the helper's data folder, and the test then checks
 * which of them the program saved below the folder named in Entidade.xml. Dispose kills the helper
 * when one was started and deletes the whole temporary folder.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using DistNFe;
using Xunit;

namespace Tests.P027
{
    /// <summary>DistNfe.exe run as 035 FormDown runs it, in its working folder, against the SEFAZ stand-in.</summary>
    public class DistNfeStartTests : IDisposable
    {
        const string Cnpj = "12345678000190";
        /// <summary>
        /// A new GUID for each test instance, so tests never share working files.
        /// </summary>
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "distnfe_" + Guid.NewGuid().ToString("N"));
        readonly string sNotas;
        Process oSefaz;

        public DistNfeStartTests()
        {
            // The helper's data folder, created inside the working folder so Dispose removes it
            // along with everything else.
            sNotas = Path.Combine(sPasta, "sefaz");
            Directory.CreateDirectory(sNotas);
        }

        public void Dispose()
        {
            // WaitForExit with a limit keeps a helper that won't die from stalling the test run.
            if (oSefaz != null) { oSefaz.Kill(); oSefaz.WaitForExit(5000); }
            Directory.Delete(sPasta, true);
        }

        /// <summary>
        /// Only the key and the destination CNPJ vary; the saved file must equal this text exactly.
        /// </summary>
        static string Nota(string sChave, string sDestino) =>
            "<?xml version=\"1.0\" encoding=\"UTF-8\"?><nfeProc xmlns=\"http://www.portalfiscal.inf.br/nfe\" versao=\"4.00\"><NFe><infNFe Id=\"NFe" + sChave + "\" versao=\"4.00\">"
            + "<ide><dhEmi>2024-04-29T10:00:00-03:00</dhEmi></ide><emit><CNPJ>11222333000181</CNPJ><xNome>DISTRIBUIDORA</xNome></emit><dest><CNPJ>" + sDestino + "</CNPJ></dest>"
            + "<total><ICMSTot><vNF>150.00</vNF></ICMSTot></total></infNFe></NFe><protNFe versao=\"4.00\"><infProt><chNFe>" + sChave + "</chNFe><cStat>100</cStat></infProt></protNFe></nfeProc>";

        int Rodar(string sArgumento, out string sErro)
        {
            // The path is quoted so that folders with spaces still reach mono as one argument.
            var oInfo = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DistNfe.exe") + "\" " + sArgumento)
            { UseShellExecute = false, WorkingDirectory = sPasta, RedirectStandardError = true, RedirectStandardOutput = true };
            using (var oExe = Process.Start(oInfo))
            {
                sErro = oExe.StandardError.ReadToEnd();
                oExe.StandardOutput.ReadToEnd();
                oExe.WaitForExit();
                // The exit code is the result the tests check: 0 on success and 1 on a usage error
                // or a missing file.
                return oExe.ExitCode;
            }
        }

        /// <summary>A stand-in of stubs/ (its bin/NAME.dll) started on a free loopback port with its data.</summary>
        internal static Process Servico(string sNome, string sDados, out int iPorta)
        {
            // Port 0 lets the system pick a free port; the listener stops at once so the helper
            // can bind that same port.
            var oLivre = new TcpListener(IPAddress.Loopback, 0);
            oLivre.Start();
            iPorta = ((IPEndPoint)oLivre.LocalEndpoint).Port;
            oLivre.Stop();
            string sDir = AppDomain.CurrentDomain.BaseDirectory, sDll = null;
            // Walks up from the test binaries' folder through each parent until
            // stubs/NAME/bin/NAME.dll is found; GetDirectoryName returns null at the root, which
            // ends the loop.
            while (sDir != null && sDll == null)
            {
                if (File.Exists(Path.Combine(sDir, "stubs", sNome, "bin", sNome + ".dll"))) sDll = Path.Combine(sDir, "stubs", sNome, "bin", sNome + ".dll");
                sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar));
            }
            // The helper receives the port and the data folder as its arguments.
            var oProcesso = Process.Start(new ProcessStartInfo("dotnet", "\"" + sDll + "\" " + iPorta + " \"" + sDados + "\"") { UseShellExecute = false, RedirectStandardOutput = true });
            // Waits for the helper's first line of output, so no request is sent before it is
            // listening.
            Assert.Contains("listening", oProcesso.StandardOutput.ReadLine());
            return oProcesso;
        }

        // Job: with Entidade.xml (the store's CNPJ, folder and A1 certificate) it takes the NF-e issued to the store
        // from the distribution, confirms their receipt and saves each under <folder>\yyyy\MM\<key>-nfeProc.xml.
        [Fact]
        public void EntidadeXml_BaixaAsNotasDaLoja()
        {
            oSefaz = Servico("Sefaz", sNotas, out int iPorta);
            // Two keys: the first note is addressed to the store's CNPJ and the second to another
            // one.
            string sMinha = "35240411222333000181550010000012341000000019", sOutra = "35240411222333000181550010000012351000000024";
            File.WriteAllText(Path.Combine(sNotas, sMinha + ".xml"), Nota(sMinha, Cnpj));
            File.WriteAllText(Path.Combine(sNotas, sOutra + ".xml"), Nota(sOutra, "99888777000166"));
            File.WriteAllText(Path.Combine(sPasta, "Entidade.xml"), "<Entidade><CNPJ>" + Cnpj + "</CNPJ><cUF>35</cUF><Pasta>" + Path.Combine(sPasta, "XML")
                + "</Pasta><Certificado>" + DistNFeTests.Pfx + "</Certificado><Senha>1234</Senha></Entidade>");
            // Started processes inherit the variable; the finally block clears it so later tests
            // don't see it.
            Environment.SetEnvironmentVariable("WSSEFAZ_SERVIDOR", "http://127.0.0.1:" + iPorta);
            try
            {
                Assert.Equal(0, Rodar("Entidade.xml", out string sErro));
            }
            finally { Environment.SetEnvironmentVariable("WSSEFAZ_SERVIDOR", null); }

            // The year and month folders come from today's date, not from the note's issue date.
            string sMes = Path.Combine(sPasta, "XML", DateTime.Now.ToString("yyyy"), DateTime.Now.ToString("MM"));
            // Only the store's own note is saved; the one addressed to the other CNPJ is not.
            Assert.Equal(new[] { Path.Combine(sMes, sMinha + "-nfeProc.xml") }, Directory.GetFiles(sMes));
            Assert.Equal(Nota(sMinha, Cnpj), File.ReadAllText(Path.Combine(sMes, sMinha + "-nfeProc.xml")));
        }

        // Without an argument, or with an Entidade.xml that isn't there, it stops with its message and exit code 1.
        [Fact]
        public void SemArgumentoOuArquivo_Falha()
        {
            Assert.Equal(1, Rodar("", out string sErro));
            Assert.Contains("Uso: DistNfe", sErro);
            // This instance's folder is new, so it has no Entidade.xml.
            Assert.Equal(1, Rodar("Entidade.xml", out sErro));
            Assert.Contains("Arquivo não encontrado: Entidade.xml", sErro);
        }
    }
}
