// Stand-in for the Control iD receipt printer SDK (CIDPrinter), a vendor library for a device
// this machine does not have. It holds only what 017 clsPrintiD calls. No printer is attached
// here, so every call throws and clsPrintiD reports the failure through its own error path.
using System;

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
        private static Exception SemImpressora()
        {
            return new InvalidOperationException("Impressora Control iD nao encontrada");
        }

        public void Iniciar() { throw SemImpressora(); }
        public void Finalizar() { throw SemImpressora(); }
        public void AbrirGaveta(PinoGaveta pino, int tempoLigado, int tempoDesligado) { throw SemImpressora(); }
        public StatusGaveta LerStatusGaveta() { throw SemImpressora(); }
        public void AtivarGuilhotina(TipoCorte corte) { throw SemImpressora(); }
        public void EnviarComando(byte[] comando) { throw SemImpressora(); }
        public void AlinharEsquerda() { throw SemImpressora(); }
        public void AlinharCentral() { throw SemImpressora(); }
        public void AlinharDireita() { throw SemImpressora(); }
        public void Imprimir(string texto) { throw SemImpressora(); }
        public void ImprimirFormatado(string texto, bool italico, bool sublinhado, bool expandido, bool negrito, bool condensado) { throw SemImpressora(); }
        public void ConfigurarCodigoDeBarras(int altura, int largura, PosicaoCaracteresBarras posicao) { throw SemImpressora(); }
        public void ImprimirCodigoDeBarras(string codigo, TipoCodigoBarras tipo) { throw SemImpressora(); }
        public void ImprimirCodigoQR(string codigo, int tamanho, QRCorrecaoErro correcao, QRModelo modelo) { throw SemImpressora(); }
    }
}
