using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using TalmeVik;
using Xunit;

namespace Tests.P058
{
    /// <summary>
    /// The integrator's window as the program starts it (argument IntegradorInvoicy) in a working folder whose
    /// kprnfeintegrador.ini points at stubs/Invoicy on a free loopback port, its certificate trusted in Mono's
    /// user store while it runs; the export files go to the send folder, the responses come in RESPOSTA.
    /// </summary>
    public class IntegradorTests : IDisposable
    {
        const string Cnpj = "11222333000181";
        readonly string sPasta = Path.Combine(Path.GetTempPath(), "talmevik_" + Guid.NewGuid().ToString("N"));
        readonly string sEnvio, sResposta, sXml, sDll;
        readonly Process oInvoicy;
        readonly object oCertificado;

        public IntegradorTests()
        {
            sEnvio = Path.Combine(sPasta, "ENVIO");
            sResposta = Path.Combine(sPasta, "RESPOSTA");
            sXml = Path.Combine(sPasta, "XML");
            Directory.CreateDirectory(sEnvio);
            var oLivre = new TcpListener(IPAddress.Loopback, 0);
            oLivre.Start();
            int iPorta = ((IPEndPoint)oLivre.LocalEndpoint).Port;
            oLivre.Stop();
            string sDir = AppDomain.CurrentDomain.BaseDirectory;
            while (sDir != null && sDll == null)
            {
                if (File.Exists(Path.Combine(sDir, "stubs", "Invoicy", "bin", "Invoicy.dll"))) sDll = Path.Combine(sDir, "stubs", "Invoicy", "bin", "Invoicy.dll");
                sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar));
            }
            oInvoicy = Process.Start(new ProcessStartInfo("dotnet", "\"" + sDll + "\" " + iPorta + " \"" + sPasta + "\" PARCEIRO01 " + Cnpj + ":CHAVE01") { UseShellExecute = false, RedirectStandardOutput = true });
            Assert.Contains("listening", oInvoicy.StandardOutput.ReadLine());
            // Mono's TLS layer checks the server's chain against the user store in new-certs.
            Assembly oAsm = Assembly.Load("Mono.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756");
            oCertificado = Activator.CreateInstance(oAsm.GetType("Mono.Security.X509.X509Certificate"), new object[] { new System.Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(sPasta, "invoicy.pem")).RawData });
            Raizes().GetType().GetMethod("Import", new[] { oCertificado.GetType() }).Invoke(Raizes(), new[] { oCertificado });
            File.WriteAllText(Path.Combine(sPasta, "kprnfeintegrador.ini"),
                "[InvoicyWS]\r\nCNPJ Empresa=" + Cnpj + "\r\nURL=https://127.0.0.1:" + iPorta + "/\r\nEMPPK=PARCEIRO01\r\nEMPCA=CHAVE01\r\nTipo Ambiente=2\r\nVersao=4.00\r\nPathXMLPDF=" + sXml + "\r\n" +
                "[InvoicyWS Integrador]\r\nEnvio=" + sEnvio + "\r\nResposta=" + sResposta + "\r\n");
        }

        object Raizes()
        {
            object oLojas = oCertificado.GetType().Assembly.GetType("Mono.Security.X509.X509StoreManager").GetProperty("NewCurrentUser").GetValue(null);
            return oLojas.GetType().GetProperty("TrustedRoot").GetValue(oLojas);
        }

        public void Dispose()
        {
            Raizes().GetType().GetMethod("Remove", new[] { oCertificado.GetType() }).Invoke(Raizes(), new[] { oCertificado });
            // Only its own certificate: the store's folder may hold another test run's, side by side.
            try { oInvoicy.Kill(); oInvoicy.WaitForExit(5000); } catch (InvalidOperationException) { }
            Directory.Delete(sPasta, true);
        }

        /// <summary>A record of iCampos fields: the given ones first, the rest empty.</summary>
        static string R(int iCampos, string sCampos) => sCampos + new string('|', iCampos - sCampos.Split('|').Length);

        /// <summary>An export file issuing NF-e sNumero, series 1: one item of 10,00 paid in cash.</summary>
        static string[] Nota(string sNumero) => new[]
        {
            R(19, "ID|E|0001|" + sNumero + "|1"),
            R(24, "B|35|00001234|VENDA|0|55|||2024-04-29 10:00:00|2024-04-29|1|3550308|1|1||2|1|||-03:00|1|1|1"),
            R(8, "C|DROGARIA TESTE LTDA|DROGARIA TESTE|123456789||||3"),
            "C02|" + Cnpj,
            "C05|RUA A|10||CENTRO|3550308|SAO PAULO|SP|01001000|1058|BRASIL|1133334444||",
            R(7, "E|CLIENTE TESTE|ISENTO||cliente@teste.com|9"),
            "E02|12345678909",
            "E05|RUA B|20||CENTRO|3550308|SAO PAULO|SP|01002000|1058|BRASIL|1155556666|cliente@teste.com",
            R(39, "I|001|7891000100103|DIPIRONA 500MG|30049099|||5102|UN|2.0000|5.00|10.00|7891000100103|UN|2.0000|5.00||||0|1|||||||||||||||||"),
            R(9, "N02|0|00|3|10.00|18.00|1.80"),
            "Q02|01|10.00|1.65|0.17",
            "S02|01|10.00|7.60|0.76",
            R(25, "W02|10.00|1.80|||10.00|||||||0.17|0.76||10.00"),
            R(8, "Y03|01|10.00|0"),
        };

        /// <summary>
        /// Drops the export file (unless aLinhas is null), runs the window until the response file is written (answering the print
        /// prompt and the review with Cancelar) or 60 s pass, and returns the window's log.
        /// </summary>
        string Rodar(string sArquivo, string[] aLinhas, Func<bool> fPronto = null, string sIntegracao = "IntegradorInvoicy")
        {
            if (aLinhas != null) File.WriteAllLines(Path.Combine(sEnvio, sArquivo), aLinhas, System.Text.Encoding.GetEncoding("ISO-8859-1"));
            fPronto = fPronto ?? (() => File.Exists(Path.Combine(sResposta, sArquivo)) && !File.Exists(Path.Combine(sEnvio, sArquivo)));
            string sDir = Environment.CurrentDirectory, sLog = "";
            CultureInfo oCultura = Thread.CurrentThread.CurrentCulture;
            Environment.CurrentDirectory = sPasta;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            try
            {
                using (var oForm = new FormMain { osParams = new[] { sIntegracao } })
                using (var oTimer = new System.Windows.Forms.Timer { Interval = 200 })
                {
                    DateTime dLimite = DateTime.Now.AddSeconds(60);
                    oTimer.Tick += (s, e) =>
                    {
                        foreach (Form oAberto in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.Visible && (f.Text == "Atenção" || f is TelteVo.Forms.FormExibirDadosNFe)).ToList())
                        {
                            Button oCancelar = oAberto.Controls.Cast<Control>().SelectMany(c => c.Controls.OfType<Button>()).First(b => b.Text == "Cancelar");
                            oAberto.Text = "";
                            oAberto.BeginInvoke(new Action(oCancelar.PerformClick));
                        }
                        if (fPronto() || DateTime.Now > dLimite)
                        {
                            oTimer.Stop();
                            sLog = string.Join("\n", oForm.Controls.OfType<ListBox>().First().Items.Cast<string>());
                            foreach (Form oAberto in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f != oForm).ToList())
                                oAberto.BeginInvoke(new Action(() => oAberto.DialogResult = DialogResult.Cancel));
                            oForm.BeginInvoke(new Action(oForm.Close));
                        }
                    };
                    oForm.Shown += (s, e) => oTimer.Start();
                    oForm.ShowDialog();
                }
            }
            finally
            {
                Environment.CurrentDirectory = sDir;
                Thread.CurrentThread.CurrentCulture = oCultura;
            }
            return sLog;
        }

        string[] Resposta(string sArquivo) => File.ReadAllLines(Path.Combine(sResposta, sArquivo));

        static string[] Campos(string[] aResposta, string sTag) => aResposta.First(l => l.StartsWith(sTag + "|")).Split('|');

        // Job (E): an export file becomes an NF-e authorised by the service, its XML and DANFE are saved in the
        // XML/PDF folder and the response file gives the access key, "3|P" and the protocol.
        [Fact]
        public void Emissao_AutorizaANotaEEscreveAResposta()
        {
            string sLog = Rodar("NFE000123.TXT", Nota("123"));
            string[] aResposta = Resposta("NFE000123.TXT");
            string[] aNfe = Campos(aResposta, "NFE");
            Assert.True(aNfe[1].Length == 44, sLog + "\n" + string.Join("\n", aResposta));
            Assert.Equal(new[] { "0001", "000000123", "001", "3", "P", "100", "Autorizado o uso da NF-e" }, aNfe.Skip(2).Take(7));
            Assert.StartsWith("135", aNfe[9]);
            Assert.Equal("ERR||", aResposta.Last());
            Assert.True(File.Exists(Path.Combine(sXml, aNfe[1] + "-nfeProc.xml")));
            Assert.True(File.Exists(Path.Combine(sXml, aNfe[1] + ".pdf")));
            Assert.Contains("<nNF>123</nNF>", Campos(aResposta, "XMLINVOICY")[1]);
        }

        // Job (E) through the connector (the integrator started as ELLEVAN.INI's "Exe Integrador=kprnfeintegrador ConectorInvoicy"
        // gives it): the request goes as a file to the connector's send folder (stubs/Invoicy in conector mode), whose answer
        // authorises the note; the connector keeps its XML and DANFE, and the response file gives "3|P".
        [Fact]
        public void EmissaoPeloConector_AutorizaANota()
        {
            string sConector = Path.Combine(sPasta, "conector"), sArquivos = Path.Combine(sPasta, "Arquivos");
            File.AppendAllText(Path.Combine(sPasta, "kprnfeintegrador.ini"), "[InvoicyWS Conector]\r\nEnvio=" + Path.Combine(sConector, "Envio") +
                "\r\nResposta=" + Path.Combine(sConector, "Retorno") + "\r\nTimeOut Resposta=60\r\n");
            var oConector = Process.Start(new ProcessStartInfo("dotnet", "\"" + sDll + "\" conector \"" + Path.Combine(sConector, "Envio") + "\" \"" + Path.Combine(sConector, "Retorno") + "\" \"" +
                Path.Combine(sArquivos, "XML") + "\" \"" + Path.Combine(sArquivos, "PDF") + "\" PARCEIRO01 " + Cnpj + ":CHAVE01") { UseShellExecute = false, RedirectStandardOutput = true });
            try
            {
                Assert.Contains("listening", oConector.StandardOutput.ReadLine());
                string sLog = Rodar("NFE000130.TXT", Nota("130"), null, "ConectorInvoicy");
                string[] aResposta = Resposta("NFE000130.TXT");
                string[] aNfe = Campos(aResposta, "NFE");
                Assert.True(aNfe[1].Length == 44, sLog + "\n" + string.Join("\n", aResposta));
                Assert.Equal(new[] { "0001", "000000130", "001", "3", "P" }, aNfe.Skip(2).Take(5));
                Assert.Single(Directory.GetFiles(Path.Combine(sArquivos, "XML")));
                Assert.Single(Directory.GetFiles(Path.Combine(sArquivos, "PDF")));
            }
            finally
            {
                oConector.Kill();
                oConector.WaitForExit(5000);
            }
        }

        // Job (S): the note's Invoicy XML, sent back with ID's new number, is authorised again under that number.
        [Fact]
        public void Substituicao_AutorizaONovoNumero()
        {
            Rodar("NFE000123.TXT", Nota("123"));
            string sXmlInvoicy = Campos(Resposta("NFE000123.TXT"), "XMLINVOICY")[1];
            string sLog = Rodar("SUB000124.TXT", new[] { "ID|S|0001|123|1|124", "B|35|00001234|VENDA|0|55", "XMLINVOICY|" + sXmlInvoicy });
            string[] aResposta = Resposta("SUB000124.TXT");
            string[] aNfe = Campos(aResposta, "NFE");
            Assert.True(aNfe[6] == "P", sLog + "\n" + string.Join("\n", aResposta));
            Assert.Equal("000000124", aNfe[1].Substring(25, 9));
            Assert.Equal("ERR||", aResposta.Last());
        }

        // Job (X): a number range is voided (102) and the response gives "2|P".
        [Fact]
        public void Inutilizacao_InutilizaAFaixa()
        {
            string sLog = Rodar("INU000200.TXT", new[] { "ID|X|0001|200|1|205" });
            string[] aResposta = Resposta("INU000200.TXT");
            string[] aNfe = Campos(aResposta, "NFE");
            Assert.True(aNfe[5] == "2" && aNfe[6] == "P", sLog + "\n" + string.Join("\n", aResposta));
            Assert.Equal("102", aNfe[7]);
            Assert.Equal("ERR||", aResposta.Last());
        }

        // The NF-e shown before it is sent (setting S) and the review cancelled: nothing is sent, the response gives "6|N".
        [Fact]
        public void RevisaoCancelada_NaoEnvia()
        {
            File.AppendAllText(Path.Combine(sPasta, "kprnfeintegrador.ini"), "Exibir Dados NFe de Envio=S\r\n");
            Rodar("NFE000500.TXT", Nota("500"));
            string[] aNfe = Campos(Resposta("NFE000500.TXT"), "NFE");
            Assert.Equal(new[] { "", "0001", "000000000", "000", "6", "N" }, aNfe.Skip(1).Take(6));
            Assert.False(Directory.Exists(sXml) && Directory.GetFiles(sXml).Any());
        }

        // A record shorter than its layout: nothing is sent, the response gives "6|N" and the error with the line.
        [Fact]
        public void RegistroCurto_RespondeComOErroEALinha()
        {
            string[] aNota = Nota("321");
            aNota[1] = "B|35|00001234|VENDA";
            Rodar("NFE000321.TXT", aNota);
            string[] aResposta = Resposta("NFE000321.TXT");
            Assert.Equal(new[] { "6", "N" }, Campos(aResposta, "NFE").Skip(5).Take(2));
            Assert.EndsWith("@B|35|00001234|VENDA|", aResposta.Last());
            Assert.StartsWith("ERR|", aResposta.Last());
        }

        // An export file the program can't read (still held by its writer): no response, the file stays for the next round.
        [Fact]
        public void ArquivoIlegivel_FicaParaAProximaVolta()
        {
            string sArquivo = Path.Combine(sEnvio, "NFE000400.TXT");
            string sLog;
            File.WriteAllLines(sArquivo, Nota("400"));
            using (new FileStream(sArquivo, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
            {
                DateTime dFim = DateTime.Now.AddSeconds(3);
                sLog = Rodar("NFE000400.TXT", null, () => DateTime.Now > dFim);
            }
            Assert.Contains("NFE000400.TXT", sLog);
            Assert.Contains("Erro:", sLog);
            Assert.True(File.Exists(sArquivo));
            Assert.False(File.Exists(Path.Combine(sResposta, "NFE000400.TXT")));
        }
    }
}
