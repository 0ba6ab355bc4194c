/*
 * Reads weights from and sends prices to a serial scale, keeping all configuration and results in
 * static fields shared by every caller. Public calls can open the port from _FoxCfg and _Port and
 * then pick a vendor class by _CodBalanca. When they open the port themselves, they close it again
 * on every path. Vendor classes use EnviarSerial and ReceberSerial on that shared port and report
 * back by writing _Peso and _Mensagem. Two modal forms sit on top for weighing a product and for
 * testing the scale. Callers set the fields before calling, and IniciarVariaveis puts back the
 * initial values.
 */
using System;
using System.IO.Ports;
using System.Diagnostics;
using System.Threading;
using Auxiliares;
using System.Text;
using System.IO;

namespace clsBalanca
{
    public class Balanca
    {
        /// <summary>
        /// Shared handle passed by ref to Auxiliar.IniciaShow and FechaShow around every serial
        /// write and read.
        /// </summary>
        private static FrmShowAlert _oMsg = null;

        /// <summary>
        /// One port for the whole process, created on first use by AbrirSerial and then reused, so
        /// its settings are rewritten on each open.
        /// </summary>
        public static SerialPort _ComPort;
        public static string _CodBalanca = string.Empty;
        public static int _DataBits = 8;
        public static string _DscBalanca = string.Empty;
        public static string _EnviarPreco = "N";
        /// <summary>
        /// Semicolon-separated port settings; when not empty, AbrirSerial always overwrites
        /// _BaudRate and _DataBits from it, and _Parity and _StopBits only when their codes are
        /// known.
        /// </summary>
        public static string _FoxCfg = "2400;8;0;0;16393";
        public static int _BaudRate = 2400;
        public static Handshake _Handshakey = Handshake.None;
        public static bool _DtrEnable = true;
        public static Parity _Parity = Parity.Mark;
        /// <summary>
        /// Accepted with or without the COM prefix; AbrirSerial normalises it.
        /// </summary>
        public static string _Port = "1";
        public static int _ReadTimeout = 500;
        public static bool _RtsEnable = true;
        /// <summary>
        /// Becomes part of the log file name that ReceberSerial writes.
        /// </summary>
        public static string _Terminal = "999";
        public static StopBits _StopBits = StopBits.One;
        public static int _WriteTimeout = 500;
        /// <summary>
        /// Last error or status text. Each public operation clears it first and vendor classes fill
        /// it on failure, so read it right after a call returns false.
        /// </summary>
        public static string _Mensagem = string.Empty;
        /// <summary>
        /// Raw scale reading divided by 1000; vendor classes set it to 0 before each read, so a
        /// failed read leaves 0.
        /// </summary>
        public static decimal _Peso = 0;

        /// <summary>
        /// With bOpenPort true the call owns the port: it opens it and closes it afterwards, even
        /// when opening or reading failed. With false it expects the caller to hold the port open,
        /// as formBuscarPeso does inside BuscarPesoComTela. An unknown _CodBalanca returns false
        /// with a message.
        /// </summary>
        public static bool BuscarPeso(bool bOpenPort)
        {
            bool bOK = false;

            _Mensagem = string.Empty;
            _Peso = 0;
            try
            {
                if (bOpenPort)
                {                
                    bOK = AbrirSerial();
                }
                else
                {
                    bOK = true;
                }
                if (bOK)
                {
                    // The chosen vendor class sends the request, parses the reply and writes _Peso
                    // and _Mensagem itself.
                    switch (_CodBalanca)
                    {
                        case "E": //ELGIN
                            bOK = Elgin.BuscarPeso();
                            break;
                        case "F": //FILIZOLA
                            bOK = Filizola.BuscarPeso();
                            break;
                        case "T": //TOLEDO
                            bOK = Toledo.BuscarPeso();
                            break;
                        case "Y": //TORREY  
                            bOK = Torrey.BuscarPeso();
                            break;
                        default:
                            bOK = false;
                            _Mensagem = "Balanca Desconhecida";
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-BuscarPeso: " + ex.Message;
            }
            if (bOpenPort)
            {
                FecharSerial();
            }
            return bOK;
        }
        /// <summary>
        /// Port ownership works as in BuscarPeso. Only surrounding blanks are removed here; whether
        /// a price is actually sent is decided inside each vendor class.
        /// </summary>
        public static bool EnviarPreco(bool bOpenPort, string sValorProduto)
        {
            bool bOK = false;

            _Mensagem = string.Empty;
            try
            {
                if (bOpenPort)
                {
                    bOK = AbrirSerial();
                }
                else
                {
                    bOK = true;
                }
                if (bOK)
                {
                    bOK = false;
                    sValorProduto = sValorProduto.Trim();
                    switch (_CodBalanca)
                    {
                        case "E": //ELGIN
                            bOK = Elgin.EnviarPreco(sValorProduto);
                            break;
                        case "F": //FILIZOLA
                            bOK = Filizola.EnviarPreco(sValorProduto);
                            break;
                        case "T": //TOLEDO
                            bOK = Toledo.EnviarPreco(sValorProduto);
                            break;
                        case "Y": //TORREY   
                            bOK = Torrey.EnviarPreco(sValorProduto);
                            break;
                        default:
                            bOK = false;
                            _Mensagem = "Balanca Desconhecida";
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-BuscarPeso: " + ex.Message;
            }
            if (bOpenPort)
            {
                FecharSerial();
            }
            return bOK;
        }
        /// <summary>
        /// Holds the port open for the whole dialog, because the form calls BuscarPeso and
        /// EnviarPreco with bOpenPort false. The form returns nothing, so success is judged only
        /// from _Peso after it closes. If the port cannot be opened, no form is shown and the
        /// message comes from AbrirSerial.
        /// </summary>
        public static bool BuscarPesoComTela(string sValorProduto)
        {
            formBuscarPeso oFrm = null;
            bool bOK = false;

            _Mensagem = string.Empty;
            try
            {
                if (AbrirSerial())
                {
                    oFrm = new formBuscarPeso();
                    oFrm._sValor = sValorProduto;
                    oFrm.ShowDialog();
                    bOK = _Peso > 0;
                }
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-BuscarPesoComTela: " + ex.Message;
            }
            if (oFrm != null)
            {
                oFrm.Dispose();
            }
            // Runs whether or not the form was shown, so the port never stays open after this
            // call.
            FecharSerial();
            return bOK;
        }
        /// <summary>
        /// Never opens the port itself; each test in the form opens and closes it. The price box is
        /// shown only when _EnviarPreco is "S".
        /// </summary>
        public static bool Diagnostico()
        {
            formDiagnostico oFrm = null;
            bool bOK = false;

            _Mensagem = string.Empty;
            try
            {
                oFrm = new formDiagnostico();
                oFrm.DescricaoLabel.Text = _DscBalanca;
                oFrm.txtValor.Visible = (_EnviarPreco == "S");
                oFrm.lblValorProduto.Visible = oFrm.txtValor.Visible;
                oFrm.ShowDialog();
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-Diagnostico: " + ex.Message;
            }
            if (oFrm != null)
            {
                oFrm.Dispose();
            }
            return bOK;
        }
        /// <summary>
        /// Writes the string unchanged and then waits 250 ms, so a following ReceberSerial starts
        /// only after that pause. A failure, including a port that was never created, returns false
        /// and sets _Mensagem with no prefix.
        /// </summary>
        public static bool EnviarSerial(string sComando)
        {
            bool bOK = false;

            Auxiliar.IniciaShow(ref _oMsg, "Enviando Comando", null, 0, false);
            try
            {
                _ComPort.Write(sComando);
                bOK = true;
                Thread.Sleep(250);
            }
            catch (Exception ex)
            {
                _Mensagem = ex.Message;
            }
            Auxiliar.FechaShow(ref _oMsg);
            return bOK;
        }
        /// <summary>
        /// Sets the same values the field initialisers use and drops the port reference, so the
        /// next AbrirSerial builds a new SerialPort.
        /// </summary>
        public static void IniciarVariaveis()
        {
            try
            {
                _ComPort = null;
                _CodBalanca = string.Empty;
                _DataBits = 8;
                _DscBalanca = string.Empty;
                _EnviarPreco = "N";
                _FoxCfg = "2400;8;0;0;16393";
                _BaudRate = 2400;
                _Handshakey = Handshake.None;
                _DtrEnable = true;
                _Parity = Parity.Mark;
                _Port = "1";
                _ReadTimeout = 500;
                _RtsEnable = true;
                _Terminal = "999";
                _StopBits = StopBits.One;
                _WriteTimeout = 500;
                _Mensagem = string.Empty;
                _Peso = 0;
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-IniciarVariaveis: " + ex.Message;
            }
        }
        /// <summary>
        /// Polls the port every 10 ms for up to 5 seconds. Each chunk replaces sResposta rather
        /// than adding to it, and the loop stops at the first chunk that is not blank. The result
        /// is whatever bytes had arrived by that moment. Blank chunks keep the loop going.
        /// </summary>
        public static bool ReceberSerial(ref string sResposta)
        {
            bool bOK = false;

            Auxiliar.IniciaShow(ref _oMsg, "Aguardando Resposta", null, 0, false);
            try
            {
                byte[] bDados;
                TimeSpan limiteTempoEspera = TimeSpan.FromMilliseconds(5000);
                Stopwatch cronometro = Stopwatch.StartNew();
                while (cronometro.Elapsed < limiteTempoEspera && !bOK)
                {
                    if (_ComPort.BytesToRead > 0)
                    {
                        bDados = new byte[_ComPort.BytesToRead];
                        _ComPort.Read(bDados, 0, bDados.Length);
                        sResposta = Encoding.UTF8.GetString(bDados, 0, bDados.Length);
                        // Every chunk is logged, blank ones included, to a file in the current
                        // directory; with _Terminal "999" the name is Balanca_999_.LOG. If this
                        // write throws, the method returns false even though sResposta already
                        // holds the data.
                        File.AppendAllText("Balanca_" + _Terminal + "_.LOG", DateTime.Now.ToString() + " - " + _CodBalanca + ": " + sResposta + Environment.NewLine);
                        bOK = !string.IsNullOrEmpty(sResposta.Trim());
                    }
                    else
                    {
                        Thread.Sleep(10);
                    }
                }
            }
            catch (Exception ex)
            {
                _Mensagem = ex.Message;
            }
            Auxiliar.FechaShow(ref _oMsg);
            return bOK;
        }

        /// <summary>
        /// Turns _FoxCfg into port settings, applies every setting and opens the port. For example,
        /// "2400;8;0;0;16393" gives 2400 baud, 8 data bits, no parity and one stop bit. The fifth
        /// field is parsed but not applied to the port.
        /// </summary>
        private static bool AbrirSerial()
        {
            bool bOK = false;

            try
            {
                if (!string.IsNullOrEmpty(_FoxCfg))
                {
                    int iValor = 0;
                    //_FoxCfg "2400;8;0;0;16393"
                    int.TryParse(Publicas.objSTR.RetString(_FoxCfg, ";", 1), out iValor);
                    _BaudRate = iValor;
                    iValor = 0;
                    int.TryParse(Publicas.objSTR.RetString(_FoxCfg, ";", 2), out iValor);
                    _DataBits = iValor;
                    iValor = 0;
                    int.TryParse(Publicas.objSTR.RetString(_FoxCfg, ";", 3), out iValor);
                    // Codes 0 to 4 map to None, Odd, Even, Mark and Space. Any other code keeps
                    // the current _Parity.
                    switch (iValor)
                    {
                        case 0:
                            _Parity = Parity.None;
                            break;
                        case 1:
                            _Parity = Parity.Odd;
                            break;
                        case 2:
                            _Parity = Parity.Even;
                            break;
                        case 3:
                            _Parity = Parity.Mark;
                            break;
                        case 4:
                            _Parity = Parity.Space;
                            break;
                        default:
                            break;
                    }
                    iValor = 0;
                    int.TryParse(Publicas.objSTR.RetString(_FoxCfg, ";", 4), out iValor);
                    // Codes 0, 3 and 4 all mean one stop bit, since the port does not accept
                    // StopBits.None. Codes outside 0..4 keep the current _StopBits.
                    switch (iValor)
                    {
                        case 0:
                        case 3:
                            _StopBits = StopBits.One;
                            break;
                        case 1:
                            _StopBits = StopBits.OnePointFive;
                            break;
                        case 2:
                            _StopBits = StopBits.Two;
                            break;
                        case 4:
                            _StopBits = StopBits.One;
                            break;
                        default:
                            break;
                    }
                    iValor = 0;
                    int.TryParse(Publicas.objSTR.RetString(_FoxCfg, ";", 5), out iValor);
                }
                if (_ComPort == null)
                {
                    _ComPort = new SerialPort();
                }
                // "1" becomes COM1 and "com3" becomes COM3. The port must be closed beforehand,
                // because SerialPort refuses a PortName change while open, which lands in the
                // catch.
                _ComPort.PortName = "COM" + _Port.ToUpper().Replace("COM", "");
                _ComPort.BaudRate = _BaudRate;
                _ComPort.Parity = _Parity;
                _ComPort.DataBits = _DataBits;
                _ComPort.StopBits = _StopBits;
                _ComPort.ReadTimeout = _ReadTimeout;
                _ComPort.WriteTimeout = _WriteTimeout;                
                _ComPort.Handshake = _Handshakey;
                _ComPort.DtrEnable = _DtrEnable;
                _ComPort.RtsEnable = _RtsEnable;
                // Opened only after every property is set, so the device sees the final settings
                // from the start.
                _ComPort.Open();
                bOK = true;
            }
            catch (Exception ex)
            {
                _Mensagem = "Balanca-AbrirSerial: " + ex.Message;
            }
            return bOK;
        }
        /// <summary>
        /// Does nothing if no port was ever created, and returns true in every case.
        /// </summary>
        private static bool FecharSerial()
        {
            if (_ComPort != null)
            {
                _ComPort.Close();
            }
            return true;
        }
    }
}
