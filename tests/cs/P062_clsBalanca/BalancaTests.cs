using System;
using System.IO.Ports;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using clsBalanca;
using Xunit;

namespace Tests.P062
{
    // Balanca keeps one scale per process in static fields, so these tests share one class and run in turn.
    public class BalancaTests
    {
        public BalancaTests()
        {
            Balanca.IniciarVariaveis();
        }

        // No serial port can be opened here (Mono refuses a pseudo-terminal), so a reply reaches the brand's
        // own check as ReceberSerial hands it on: the received bytes read as UTF-8.
        private static bool Verificar(string sMarca, byte[] bResposta)
        {
            Type oMarca = typeof(Balanca).Assembly.GetType("clsBalanca." + sMarca);
            MethodInfo oVerificar = oMarca.GetMethod("VerificarResposta", BindingFlags.NonPublic | BindingFlags.Static);
            return (bool)oVerificar.Invoke(null, new object[] { Encoding.UTF8.GetString(bResposta) });
        }

        private static byte[] Bytes(string s) => Encoding.ASCII.GetBytes(s);

        // Job: weighing at the sale. Each brand's reply gives the weight in kilograms, the separators dropped
        // and the digits read as grams; Toledo and Filizola need only STX, Torrey a CR and LF around its labels.
        [Theory]
        [InlineData("Elgin", "\u0002 01,250\u0003\r", "1.25")]
        [InlineData("Filizola", "\u000200.500\u0003", "0.5")]
        [InlineData("Toledo", "\u000202,345", "2.345")]
        [InlineData("Torrey", "PESO  0,350 KG\r\n", "0.35")]
        public void Reply_GivesWeight(string sMarca, string sResposta, string sPeso)
        {
            Assert.True(Verificar(sMarca, Bytes(sResposta)));
            Assert.Equal(decimal.Parse(sPeso, System.Globalization.CultureInfo.InvariantCulture), Balanca._Peso);
            Assert.Equal(string.Empty, Balanca._Mensagem);
        }

        // The scale's status markers, a bad frame and no reply are refused with the message the sale shows.
        [Theory]
        [InlineData("Elgin", "\u0002IIIII\u0003", "Peso Instável !")]
        [InlineData("Filizola", "\u0002NNNNN\u0003", "Peso Inválido (Prato Aliviado) !")]
        [InlineData("Toledo", "\u0002SSSSS\u0003", "Em Sobrecarga !")]
        [InlineData("Elgin", "\u0002-01,250\u0003", "Peso Negativo !")]
        [InlineData("Filizola", "\u000200,000\u0003", "Peso Igual a Zero !")]
        [InlineData("Elgin", "\u000201,250", "Peso Inválido !")]
        [InlineData("Toledo", "01,250\u0003", "Peso Inválido !")]
        [InlineData("Torrey", "", "Erro na Comunicação com a Balança !")]
        [InlineData("Torrey", " 1,250 KG\r", "Peso Inválido !")]
        [InlineData("Torrey", "NEG\r\n", "Peso Negativo !")]
        [InlineData("Torrey", "OVR\r\n", "Em Sobrecarga !")]
        public void Reply_Refused(string sMarca, string sResposta, string sMensagem)
        {
            Assert.False(Verificar(sMarca, Bytes(sResposta)));
            Assert.Equal(0m, Balanca._Peso);
            Assert.Equal(sMensagem, Balanca._Mensagem);
        }

        // An unknown scale code fails before any serial traffic, on the caller's port or none.
        [Fact]
        public void UnknownScale_FailsWithoutPort()
        {
            Balanca._CodBalanca = "X";
            Assert.False(Balanca.BuscarPeso(false));
            Assert.Equal("Balanca Desconhecida", Balanca._Mensagem);
            Assert.False(Balanca.EnviarPreco(false, "12,50"));
            Assert.Equal("Balanca Desconhecida", Balanca._Mensagem);
            Assert.Null(Balanca._ComPort);
        }

        // With price sending off, or no positive price, every brand reports success without touching the port.
        [Theory]
        [InlineData("E", "N", "12,50")]
        [InlineData("F", "N", "12,50")]
        [InlineData("T", "S", "0,00")]
        [InlineData("Y", "S", "")]
        public void EnviarPreco_NothingToSend_Succeeds(string sCodigo, string sEnviar, string sValor)
        {
            Balanca._CodBalanca = sCodigo;
            Balanca._EnviarPreco = sEnviar;
            Assert.True(Balanca.EnviarPreco(false, sValor));
            Assert.Equal(string.Empty, Balanca._Mensagem);
            Assert.Null(Balanca._ComPort);
        }

        // A price that must be sent and acknowledged fails when the scale cannot be reached.
        [Fact]
        public void EnviarPreco_NoAnswer_Fails()
        {
            Balanca._CodBalanca = "F";
            Balanca._EnviarPreco = "S";
            Assert.False(Balanca.EnviarPreco(false, "12,50"));
            Assert.Equal("Erro Ao Enviar Valor Para Balanca", Balanca._Mensagem);
        }

        // Job: weighing at the sale as 004 starts it. The terminal's setting (baud;data bits;parity;stop bits)
        // configures the port before it opens; codes out of range keep the current value; an empty setting
        // keeps them all. A port that does not open ends the call with its message, and no prompt is left.
        [Theory]
        [InlineData("9600;7;2;2;16393", 9600, 7, Parity.Even, StopBits.Two)]
        [InlineData("4800;8;9;9;0", 4800, 8, Parity.Mark, StopBits.One)]
        [InlineData("1200;8;1;4;0", 1200, 8, Parity.Odd, StopBits.One)]
        [InlineData("", 2400, 8, Parity.Mark, StopBits.One)]
        public void BuscarPesoComTela_SettingsApplied_PortMissing(string sFoxCfg, int iBaud, int iBits, Parity eParidade, StopBits eParada)
        {
            Balanca._CodBalanca = "T";
            Balanca._Port = "com98";
            Balanca._FoxCfg = sFoxCfg;
            Balanca._Peso = 1;
            Assert.False(Balanca.BuscarPesoComTela("7,90"));
            Assert.StartsWith("Balanca-AbrirSerial: ", Balanca._Mensagem);
            Assert.Equal("COM98", Balanca._ComPort.PortName);
            Assert.False(Balanca._ComPort.IsOpen);
            Assert.Equal(iBaud, Balanca._BaudRate);
            Assert.Equal(iBits, Balanca._DataBits);
            Assert.Equal(eParidade, Balanca._Parity);
            Assert.Equal(eParada, Balanca._StopBits);
            Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is formBuscarPeso);
        }

        // Job: the terminal's scale test (080). The screen names the scale and shows the price box only when
        // price sending is "S".
        [Theory]
        [InlineData("S", true)]
        [InlineData("N", false)]
        public void Diagnostico_ShowsPriceBoxWhenSending(string sEnviar, bool bVisivel)
        {
            Balanca._DscBalanca = "BALANCA DO CAIXA";
            Balanca._EnviarPreco = sEnviar;
            string sDescricao = null;
            bool? bPreco = null;
            var oTimer = new Timer { Interval = 100 };
            oTimer.Tick += (s, e) =>
            {
                Form oTela = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f is formDiagnostico);
                if (oTela == null) return;
                oTimer.Stop();
                sDescricao = oTela.Controls["DescricaoLabel"].Text;
                bPreco = oTela.Controls["txtValor"].Visible;
                oTela.Close();
            };
            oTimer.Start();
            Balanca.Diagnostico();
            oTimer.Dispose();
            Assert.Equal("BALANCA DO CAIXA", sDescricao);
            Assert.Equal(bVisivel, bPreco);
            Assert.Equal(string.Empty, Balanca._Mensagem);
        }
    }
}
