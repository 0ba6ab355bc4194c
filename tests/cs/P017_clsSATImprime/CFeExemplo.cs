/*
 * Builds the sample CF-e XML for the receipt tests and a printer that records each call made to
 * it. Venda and Cancelamento assemble whole documents from the shared fragments Ide, Emit and
 * Assinatura, and the cancellation points back to the sale key through chCanc. NovaPasta gives
 * each test an empty temporary folder for its files. ImpressoraGravada adds one text entry to
 * Chamadas for each interface call, so a test can compare the exact sequence the printer would
 * have received.
 */
using System;
using System.Collections.Generic;
using System.IO;
using CIDPrinter;

namespace Tests.P017
{
    /// <summary>
    /// CF-e documents for the tests, written to a folder of their own.
    /// </summary>
    internal static class CFeExemplo
    {
        /// <summary>
        /// The sale key has 44 characters. It appears in the Id as "CFe" + key, in the
        /// cancellation's chCanc and in the file names the tests write, so all of these must stay
        /// in step.
        /// </summary>
        public const string ChaveVenda = "35240112345678000195590009000040190001234561";
        /// <summary>
        /// The cancellation key is also 44 characters and differs from the sale key, so both files
        /// can sit in one folder.
        /// </summary>
        public const string ChaveCanc = "35240112345678000195590009000040190001244562";

        private const string Emit =
            "<emit><CNPJ>12345678000195</CNPJ><xNome>FARMACIA EXEMPLO LTDA</xNome><xFant>FARMACIA EXEMPLO</xFant>" +
            "<enderEmit><xLgr>RUA A</xLgr><nro>10</nro><xCpl>SALA 1</xCpl><xBairro>CENTRO</xBairro><xMun>SAO PAULO</xMun><CEP>01001000</CEP></enderEmit>" +
            "<IE>111111111111</IE><cRegTrib>3</cRegTrib></emit>";

        private const string Assinatura =
            "<Signature><SignedInfo><Reference URI=\"\"><DigestValue>DV</DigestValue></Reference></SignedInfo></Signature>";

        /// <summary>
        /// Only the coupon number, emission time, environment type and QR signature change per
        /// document; the date 20240131 is fixed.
        /// </summary>
        private static string Ide(string sNCFe, string sHEmi, string sTpAmb, string sQr)
        {
            return "<ide><cUF>35</cUF><cNF>123456</cNF><mod>59</mod><nserieSAT>900004019</nserieSAT><nCFe>" + sNCFe + "</nCFe>" +
                "<dEmi>20240131</dEmi><hEmi>" + sHEmi + "</hEmi><cDV>1</cDV><tpAmb>" + sTpAmb + "</tpAmb><CNPJ>11111111000111</CNPJ>" +
                "<signAC>AC</signAC><assinaturaQRCODE>" + sQr + "</assinaturaQRCODE><numeroCaixa>001</numeroCaixa></ide>";
        }

        /// <summary>
        /// One item, 2 x 5.00 = 10.00, with a tax figure of 1.50, paid 20.00 with 10.00 change. The
        /// sale receipt's QR is built from this Id, 20240131 + 153045, vCFe 10.00, the CPF and
        /// QRSIG.
        /// </summary>
        public static string Venda(string sXProd = "DIPIRONA 500MG", string sTpAmb = "1")
        {
            return "<CFe><infCFe Id=\"CFe" + ChaveVenda + "\" versao=\"0.08\">" + Ide("000123", "153045", sTpAmb, "QRSIG") + Emit +
                "<dest><CPF>12345678909</CPF></dest>" +
                "<det nItem=\"1\"><prod><cProd>789</cProd><xProd>" + sXProd + "</xProd><CFOP>5102</CFOP><uCom>UN</uCom>" +
                "<qCom>2.0000</qCom><vUnCom>5.00</vUnCom><vProd>10.00</vProd><indRegra>A</indRegra><vItem>10.00</vItem></prod>" +
                "<imposto><vItem12741>1.50</vItem12741></imposto></det>" +
                "<total><ICMSTot><vProd>10.00</vProd><vDesc>0.00</vDesc><vOutro>0.00</vOutro></ICMSTot><vCFe>10.00</vCFe><vCFeLei12741>1.50</vCFeLei12741></total>" +
                "<pgto><MP><cMP>01</cMP><vMP>20.00</vMP></MP><vTroco>10.00</vTroco></pgto>" +
                "<infAdic><infCpl>OBRIGADO</infCpl></infAdic></infCFe>" + Assinatura + "</CFe>";
        }

        /// <summary>
        /// chCanc names the sale key. dEmi/hEmi 160000 sits outside ide and hEmi 160001 inside it;
        /// the tests see these as the times in the two QR strings.
        /// </summary>
        public static string Cancelamento()
        {
            return "<CFeCanc><infCFe Id=\"CFe" + ChaveCanc + "\" chCanc=\"CFe" + ChaveVenda + "\" versao=\"0.08\">" +
                "<dEmi>20240131</dEmi><hEmi>160000</hEmi>" + Ide("000124", "160001", "1", "QRCANC") + Emit +
                "<dest><CPF>12345678909</CPF></dest><total><vCFe>10.00</vCFe></total></infCFe>" + Assinatura + "</CFeCanc>";
        }

        public static string NovaPasta()
        {
            // A GUID in "N" format makes the folder name unique per call; the caller deletes the
            // folder.
            string sPasta = Path.Combine(Path.GetTempPath(), "p017_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sPasta);
            return sPasta;
        }
    }

    /// <summary>
    /// Stands where the Control iD printer would be and writes down every call clsPrintiD makes.
    /// </summary>
    internal class ImpressoraGravada : ICIDPrint
    {
        /// <summary>
        /// Entries follow call order; each is a fixed prefix plus the arguments the assertions
        /// check.
        /// </summary>
        public readonly List<string> Chamadas = new List<string>();

        public void Iniciar() { Chamadas.Add("Iniciar"); }
        public void Finalizar() { Chamadas.Add("Finalizar"); }
        public void AbrirGaveta(PinoGaveta pino, int tempoLigado, int tempoDesligado) { Chamadas.Add("Gaveta:" + pino + ":" + tempoLigado + ":" + tempoDesligado); }
        public StatusGaveta LerStatusGaveta() { Chamadas.Add("StatusGaveta"); return StatusGaveta.FECHADA; }
        public void AtivarGuilhotina(TipoCorte corte) { Chamadas.Add("Corte:" + corte); }
        /// <summary>
        /// The bytes are stored as hyphen-separated hex pairs, as BitConverter.ToString writes
        /// them.
        /// </summary>
        public void EnviarComando(byte[] comando) { Chamadas.Add("Cmd:" + BitConverter.ToString(comando)); }
        public void AlinharEsquerda() { Chamadas.Add("Alinhar:E"); }
        public void AlinharCentral() { Chamadas.Add("Alinhar:C"); }
        public void AlinharDireita() { Chamadas.Add("Alinhar:D"); }
        public void Imprimir(string texto) { Chamadas.Add("Texto:" + texto); }
        public void ImprimirFormatado(string texto, bool italico, bool sublinhado, bool expandido, bool negrito, bool condensado)
        {
            // Flags are always written in the order B, C, E, I, S, whatever the parameter order.
            // With no flags the entry starts "Fmt::", so a condensed line reads "Fmt:C:" and a
            // plain one "Fmt::".
            Chamadas.Add("Fmt:" + (negrito ? "B" : "") + (condensado ? "C" : "") + (expandido ? "E" : "") + (italico ? "I" : "") + (sublinhado ? "S" : "") + ":" + texto);
        }
        public void ConfigurarCodigoDeBarras(int altura, int largura, PosicaoCaracteresBarras posicao) { Chamadas.Add("CfgBarras"); }
        public void ImprimirCodigoDeBarras(string codigo, TipoCodigoBarras tipo) { Chamadas.Add("Barras:" + codigo); }
        public void ImprimirCodigoQR(string codigo, int tamanho, QRCorrecaoErro correcao, QRModelo modelo) { Chamadas.Add("QR:" + codigo); }
    }
}
