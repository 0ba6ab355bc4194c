// Stand-in for the Control iD receipt printer SDK (CIDPrinter), a vendor library for a device
// this machine does not have. It holds only what 017 clsPrintiD calls. CIDPrintiD is a plain
// printer of its own: like the fiscal printer's stand-in, it appends what it prints to the paper
// file Impressora.txt in the working folder, each line in its alignment (48 columns, 64 condensed),
// a bar code or QR code as a line of its data, a cut as a dashed line. Commands (line spacing) leave
// nothing on the paper, and the drawer, opened by a pulse, is closed again by hand.
using System;
using System.IO;
using System.Text;

namespace CIDPrinter
{
    public enum PinoGaveta { Pino2, Pino5 }
    public enum TipoCorte { TOTAL, PARCIAL }
    public enum PosicaoCaracteresBarras { NENHUMA }
    public enum StatusGaveta { ABERTA, FECHADA }
    public enum TipoCodigoBarras { Code128 }
    public enum QRCorrecaoErro { ZERO }
    public enum QRModelo { TRES }

    public interface ICIDPrint
    {
        void Iniciar();
        void Finalizar();
        void AbrirGaveta(PinoGaveta pino, int tempoLigado, int tempoDesligado);
        StatusGaveta LerStatusGaveta();
        void AtivarGuilhotina(TipoCorte corte);
        void EnviarComando(byte[] comando);
        void AlinharEsquerda();
        void AlinharCentral();
        void AlinharDireita();
        void Imprimir(string texto);
        void ImprimirFormatado(string texto, bool italico, bool sublinhado, bool expandido, bool negrito, bool condensado);
        void ConfigurarCodigoDeBarras(int altura, int largura, PosicaoCaracteresBarras posicao);
        void ImprimirCodigoDeBarras(string codigo, TipoCodigoBarras tipo);
        void ImprimirCodigoQR(string codigo, int tamanho, QRCorrecaoErro correcao, QRModelo modelo);
    }

    public class CIDPrintiD : ICIDPrint
    {
        /// <summary>The printer's paper in the working folder.</summary>
        public const string Papel = "Impressora.txt";
        private readonly StringBuilder _sbLinha = new StringBuilder();
        private char _cAlinhamento = 'E';
        private int _iColunas = 48;

        public void Iniciar() { _sbLinha.Clear(); _cAlinhamento = 'E'; }
        public void Finalizar() { if (_sbLinha.Length > 0) Avancar(); }
        public void AbrirGaveta(PinoGaveta pino, int tempoLigado, int tempoDesligado) { }
        public StatusGaveta LerStatusGaveta() { return StatusGaveta.FECHADA; }
        public void AtivarGuilhotina(TipoCorte corte) { Finalizar(); Escrever(new string('-', 48)); }
        public void EnviarComando(byte[] comando) { }
        public void AlinharEsquerda() { _cAlinhamento = 'E'; }
        public void AlinharCentral() { _cAlinhamento = 'C'; }
        public void AlinharDireita() { _cAlinhamento = 'D'; }
        public void Imprimir(string texto) { ImprimirFormatado(texto, false, false, false, false, false); }

        /// <summary>Adds the text to the line; each line break prints the line.</summary>
        public void ImprimirFormatado(string texto, bool italico, bool sublinhado, bool expandido, bool negrito, bool condensado)
        {
            _iColunas = condensado ? 64 : 48;
            string[] aPartes = texto.Replace("\r\n", "\n").Split('\n');
            _sbLinha.Append(aPartes[0]);
            for (int i = 1; i < aPartes.Length; i++)
            {
                Avancar();
                _sbLinha.Append(aPartes[i]);
            }
        }

        public void ConfigurarCodigoDeBarras(int altura, int largura, PosicaoCaracteresBarras posicao) { }
        public void ImprimirCodigoDeBarras(string codigo, TipoCodigoBarras tipo) { Finalizar(); _sbLinha.Append("[" + tipo + "] " + codigo.Trim()); Avancar(); }
        public void ImprimirCodigoQR(string codigo, int tamanho, QRCorrecaoErro correcao, QRModelo modelo) { Finalizar(); _sbLinha.Append("[QR] " + codigo.Trim()); Avancar(); }

        /// <summary>Prints the line in its alignment and starts the next.</summary>
        private void Avancar()
        {
            string sLinha = _sbLinha.ToString();
            int iSobra = Math.Max(0, _iColunas - sLinha.Length);
            Escrever(new string(' ', _cAlinhamento == 'D' ? iSobra : _cAlinhamento == 'C' ? iSobra / 2 : 0) + sLinha);
            _sbLinha.Clear();
        }

        private static void Escrever(string sLinha)
        {
            File.AppendAllText(Papel, sLinha.TrimEnd() + Environment.NewLine, Encoding.Default);
        }
    }
}
