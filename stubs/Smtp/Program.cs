// Stand-in for the store's mail server (TB_EMPRESAS SMTP_EMAIL / NRO_PORTA), which 024 FormManure
// sends an order's file to through 005 Auxiliar.EnviarEmail: a console SMTP server on 127.0.0.1.
// Usage: Smtp [port] [folder] (default 2525 and the current folder). It takes any login, keeps each
// message it receives as <folder>/<n>.eml (the envelope's "X-Envelope-From"/"X-Envelope-To" lines,
// then the message as sent) and prints "listening on 127.0.0.1:PORT" when ready.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SmtpStandIn {
    /// <summary>
    /// Serves each accepted connection on its own background thread, and a single counter shared by
    /// those threads numbers the saved messages from 1 on each run. Unlike a real SMTP server, it
    /// never delivers or relays anything.
    /// </summary>
    public static class Program {
        private static int iMensagens;

        public static void Main(string[] args) {
            int iPorta = args.Length > 0 ? int.Parse(args[0]) : 2525;
            string sPasta = args.Length > 1 ? args[1] : Directory.GetCurrentDirectory();
            Directory.CreateDirectory(sPasta);
            TcpListener oServidor = new TcpListener(IPAddress.Loopback, iPorta);
            oServidor.Start();
            Console.WriteLine("listening on 127.0.0.1:" + iPorta);
            while (true) {
                TcpClient oCliente = oServidor.AcceptTcpClient();
                new Thread(() => Atender(oCliente, sPasta)) { IsBackground = true }.Start();
            }
        }

        private static void Atender(TcpClient oCliente, string sPasta) {
            using (oCliente)
            using (NetworkStream oRede = oCliente.GetStream())
            using (StreamReader oLeitor = new StreamReader(oRede, Encoding.Latin1))
            using (StreamWriter oEscritor = new StreamWriter(oRede, Encoding.Latin1) { NewLine = "\r\n", AutoFlush = true }) {
                string sDe = null;
                List<string> lPara = new List<string>();
                oEscritor.WriteLine("220 127.0.0.1 SMTP");
                string sLinha;
                while ((sLinha = oLeitor.ReadLine()) != null) {
                    string sComando = sLinha.ToUpperInvariant();
                    if (sComando.StartsWith("EHLO")) {
                        oEscritor.WriteLine("250-127.0.0.1");
                        oEscritor.WriteLine("250 AUTH LOGIN PLAIN");
                    } else if (sComando.StartsWith("HELO")) {
                        oEscritor.WriteLine("250 127.0.0.1");
                    } else if (sComando.StartsWith("AUTH PLAIN")) {
                        if (sComando.Trim() == "AUTH PLAIN") { oEscritor.WriteLine("334 "); oLeitor.ReadLine(); }
                        oEscritor.WriteLine("235 Authentication successful");
                    } else if (sComando.StartsWith("AUTH LOGIN")) {
                        // The user (unless sent with the command) and the password, each answered in turn.
                        if (sComando.Trim() == "AUTH LOGIN") { oEscritor.WriteLine("334 VXNlcm5hbWU6"); oLeitor.ReadLine(); }
                        oEscritor.WriteLine("334 UGFzc3dvcmQ6");
                        // The credential lines are read and dropped without being decoded, and 235
                        // follows whatever they hold, where a real server answers 535 to a wrong
                        // pair.
                        oLeitor.ReadLine();
                        oEscritor.WriteLine("235 Authentication successful");
                    } else if (sComando.StartsWith("MAIL FROM:")) {
                        sDe = Endereco(sLinha.Substring(10));
                        lPara.Clear();
                        oEscritor.WriteLine("250 OK");
                    } else if (sComando.StartsWith("RCPT TO:")) {
                        if (sDe == null) { oEscritor.WriteLine("503 MAIL first"); continue; }
                        lPara.Add(Endereco(sLinha.Substring(8)));
                        oEscritor.WriteLine("250 OK");
                    } else if (sComando.StartsWith("DATA")) {
                        if (lPara.Count == 0) { oEscritor.WriteLine("503 RCPT first"); continue; }
                        oEscritor.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        StringBuilder sbMensagem = new StringBuilder();
                        sbMensagem.Append("X-Envelope-From: ").Append(sDe).Append("\r\n");
                        sbMensagem.Append("X-Envelope-To: ").Append(string.Join(", ", lPara)).Append("\r\n");
                        while ((sLinha = oLeitor.ReadLine()) != null && sLinha != ".") {
                            // A leading dot was doubled by the sender (RFC 5321 4.5.2).
                            sbMensagem.Append(sLinha.StartsWith("..") ? sLinha.Substring(1) : sLinha).Append("\r\n");
                        }
                        int iNumero = Interlocked.Increment(ref iMensagens);
                        File.WriteAllText(Path.Combine(sPasta, iNumero + ".eml"), sbMensagem.ToString(), Encoding.Latin1);
                        sDe = null;
                        lPara.Clear();
                        oEscritor.WriteLine("250 OK: queued as " + iNumero);
                    } else if (sComando.StartsWith("RSET")) {
                        sDe = null;
                        lPara.Clear();
                        oEscritor.WriteLine("250 OK");
                    } else if (sComando.StartsWith("NOOP")) {
                        oEscritor.WriteLine("250 OK");
                    } else if (sComando.StartsWith("QUIT")) {
                        oEscritor.WriteLine("221 Bye");
                        return;
                    } else {
                        oEscritor.WriteLine("502 Command not implemented");
                    }
                }
            }
        }

        private static string Endereco(string sTexto) {
            string s = sTexto.Trim();
            int i = s.IndexOf('<'), j = s.IndexOf('>');
            return i >= 0 && j > i ? s.Substring(i + 1, j - i - 1) : s.Split(' ')[0];
        }
    }
}
