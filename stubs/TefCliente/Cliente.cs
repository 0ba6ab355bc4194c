// Stand-in for the TEF client program (the card terminal's manager) that 018 clsTEF talks to
// through files: it watches the request folder, answers each request with a status file and, for a
// sale or a cancellation, with a response file in the response folder, in the "key = value" layout
// that clsGerenciadorPadraoTxt writes and reads. A sale is approved when its amount (003-000, in
// cents, or with SiTef's decimal comma) is above zero and within the card's limit; a cancellation when it names an NSU this
// client approved, with the same amount. Confirmations (CNF) and undos (NCN) are recorded.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;

namespace TefCliente
{
    public sealed class Cliente : IDisposable
    {
        private readonly string sReq, sResp, sConfirmacao;
        private readonly long lLimiteCentavos;
        private readonly Dictionary<string, long> dAprovadas = new Dictionary<string, long>();
        private readonly Thread oThread;
        private volatile bool bParar;
        private int iNsu;

        /// <summary>NSUs confirmed (CNF) and undone (NCN), in arrival order.</summary>
        public readonly List<string> Confirmadas = new List<string>(), Desfeitas = new List<string>();

        /// <param name="sAck">The acknowledgement's extension: the TEF Dial and SiTef clients' .sts, ConvCard's .ok.</param>
        public Cliente(string sPastaReq, string sPastaResp, long lLimite, string sAck = ".sts")
        {
            sReq = sPastaReq; sResp = sPastaResp; lLimiteCentavos = lLimite; sConfirmacao = sAck;
            Directory.CreateDirectory(sReq);
            Directory.CreateDirectory(sResp);
            oThread = new Thread(Vigiar) { IsBackground = true };
            oThread.Start();
        }

        private void Vigiar()
        {
            while (!bParar)
            {
                foreach (string sArquivo in Directory.GetFiles(sReq))
                {
                    // 018 writes a SiTef request as <file>.wrk and then copies it under its name: the work file is no request.
                    if (sArquivo.EndsWith(".wrk", StringComparison.OrdinalIgnoreCase)) continue;
                    Dictionary<string, string> dPedido;
                    // The program writes 999-999 last: a request without it is still being written.
                    try { dPedido = Ler(sArquivo); if (!dPedido.ContainsKey("999-999")) continue; File.Delete(sArquivo); }
                    catch (IOException) { continue; }
                    Responder(Path.GetFileName(sArquivo), dPedido);
                }
                Thread.Sleep(50);
            }
        }

        private static Dictionary<string, string> Ler(string sArquivo)
        {
            var d = new Dictionary<string, string>();
            foreach (string sLinha in File.ReadAllLines(sArquivo))
            {
                int i = sLinha.IndexOf(" = ", StringComparison.Ordinal);
                if (i > 0) d[sLinha.Substring(0, i).Trim()] = sLinha.Substring(i + 3);
            }
            return d;
        }

        private string Valor(Dictionary<string, string> d, string sChave) { string s; return d.TryGetValue(sChave, out s) ? s : ""; }

        private void Responder(string sNome, Dictionary<string, string> dPedido)
        {
            string sFuncao = Valor(dPedido, "000-000"), sId = Valor(dPedido, "001-000");
            Gravar(Path.GetFileNameWithoutExtension(sNome) + sConfirmacao, new[] { "000-000 = " + sFuncao, "001-000 = " + sId });
            if (sFuncao == "CNF" || sFuncao == "NCN")
            {
                lock (Confirmadas) (sFuncao == "CNF" ? Confirmadas : Desfeitas).Add(Valor(dPedido, "012-000"));
                return;
            }
            long lValor; decimal dValor;
            // SiTef's sale comes with its decimal comma (10,00), the others' amounts in cents (1000); the answer repeats it as sent.
            string sValor = Valor(dPedido, "003-000");
            if (sValor.Contains(",")) { decimal.TryParse(sValor.Replace(".", "").Replace(",", "."), NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out dValor); lValor = (long)(dValor * 100); }
            else long.TryParse(sValor, NumberStyles.None, CultureInfo.InvariantCulture, out lValor);
            string sMotivo = null, sNsu = Valor(dPedido, "012-000");
            if (sFuncao == "CRT")
            {
                if (lValor <= 0) sMotivo = "VALOR INVALIDO";
                else if (lValor > lLimiteCentavos) sMotivo = "TRANSACAO NEGADA - SALDO INSUFICIENTE";
                else { sNsu = (++iNsu).ToString("D6"); lock (dAprovadas) dAprovadas[sNsu] = lValor; }
            }
            else if (sFuncao == "CNC")
            {
                long lAprovado;
                lock (dAprovadas)
                    if (!dAprovadas.TryGetValue(sNsu, out lAprovado) || lAprovado != lValor) sMotivo = "TRANSACAO NAO ENCONTRADA";
                    else dAprovadas.Remove(sNsu);
            }
            else sMotivo = "FUNCAO NAO SUPORTADA";

            DateTime dAgora = DateTime.Now;
            var lResposta = new List<string>
            {
                "000-000 = " + sFuncao, "001-000 = " + sId, "002-000 = " + Valor(dPedido, "002-000"), "003-000 = " + sValor,
                "009-000 = " + (sMotivo == null ? "0" : "5"), "010-000 = REDE TESTE",
            };
            if (sMotivo == null)
            {
                string[] aComprovante = { "COMPROVANTE DE " + (sFuncao == "CRT" ? "VENDA" : "CANCELAMENTO"), "NSU " + sNsu,
                    "VALOR " + (lValor / 100m).ToString("0.00", CultureInfo.InvariantCulture) };
                lResposta.AddRange(new[] { "011-000 = 10", "012-000 = " + sNsu, "013-000 = A" + sNsu, "022-000 = " + dAgora.ToString("ddMMyyyy"),
                    "023-000 = " + dAgora.ToString("HHmmss"), "027-000 = C" + sNsu, "028-000 = " + aComprovante.Length });
                lResposta.AddRange(aComprovante.Select((s, i) => "029-" + (i + 1).ToString("D3") + " = \"" + s + "\""));
                lResposta.Add("030-000 = " + (sFuncao == "CRT" ? "TRANSACAO APROVADA" : "CANCELAMENTO APROVADO"));
            }
            else lResposta.Add("030-000 = " + sMotivo);
            lResposta.Add("999-999 = 0");
            Gravar(sNome, lResposta.ToArray());
        }

        /// <summary>Written beside and then moved in, so the program never reads half a file.</summary>
        private void Gravar(string sNome, string[] aLinhas)
        {
            string sTemp = Path.Combine(sResp, "~" + sNome);
            File.WriteAllLines(sTemp, aLinhas);
            string sDestino = Path.Combine(sResp, sNome);
            if (File.Exists(sDestino)) File.Delete(sDestino);
            File.Move(sTemp, sDestino);
        }

        public void Dispose()
        {
            bParar = true;
            oThread.Join(2000);
        }

        /// <summary>TefCliente.exe request-folder response-folder [limit in cents] [acknowledgement's extension]; runs until Enter.</summary>
        public static void Main(string[] aArgs)
        {
            using (new Cliente(aArgs[0], aArgs[1], aArgs.Length > 2 ? long.Parse(aArgs[2]) : 100000, aArgs.Length > 3 ? aArgs[3] : ".sts"))
            {
                Console.WriteLine("watching " + aArgs[0]);
                Console.ReadLine();
            }
        }
    }
}
