/*
 * Runs SATImprime end to end with the printer interface replaced by ImpressoraGravada. Each test
 * checks the result code and message and the exact calls the printer received. Each test gets a
 * fresh instance: the constructor sets pt-BR and installs the recorder in the static
 * clsPrintiD.cidPrinter, and Dispose restores both and deletes the temporary folder. Novo fills
 * the fields every run needs, Cupom adds those for printing a CF-e from a file written by Gravar,
 * and ExecutarFuncaoImpressora then carries out the chosen function.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using CIDPrinter;
using clsSATImprime;
using clsSATImprime.Classes;
using clsSATImprime.PrintiD;
using Xunit;

namespace Tests.P017
{
    /// <summary>
    /// SATImprime as 010 FormSat.ImpressaoLocal drives it: the receipt of a CF-e, the drawer and
    /// free text. clsRetorno and clsPrintiD.cidPrinter are shared, so these tests run one at a
    /// time; the Control iD printer is replaced by one that writes down what it is sent.
    /// </summary>
    [Collection("P017 SATImprime")]
    public class SATImprimeTests : IDisposable
    {
        private static readonly string NL = Environment.NewLine;
        /// <summary>
        /// The field initializer runs before the constructor changes the culture, so this holds the
        /// caller's culture for Dispose to restore.
        /// </summary>
        private readonly CultureInfo _cultura = Thread.CurrentThread.CurrentCulture;
        /// <summary>
        /// The static printer is read here for the same reason, before the constructor replaces it.
        /// </summary>
        private readonly ICIDPrint _impressoraOriginal = clsPrintiD.cidPrinter;
        private readonly ImpressoraGravada _imp = new ImpressoraGravada();
        /// <summary>
        /// Each test instance gets its own folder, which Dispose removes.
        /// </summary>
        private readonly string _pasta = CFeExemplo.NovaPasta();

        public SATImprimeTests()
        {
            // The program runs in Brazil; amounts print with the decimal comma.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            clsPrintiD.cidPrinter = _imp;
        }

        public void Dispose()
        {
            clsPrintiD.cidPrinter = _impressoraOriginal;
            Thread.CurrentThread.CurrentCulture = _cultura;
            // The delete is recursive because the folder still holds the XML files the test wrote.
            Directory.Delete(_pasta, true);
        }

        private string Gravar(string sNome, string sXml)
        {
            string sArq = Path.Combine(_pasta, sNome);
            File.WriteAllText(sArq, sXml);
            return sArq;
        }

        /// <summary>
        /// The port "USB" and the setting "9600" are the same for every test; only the printer type
        /// and function vary.
        /// </summary>
        private static SATImprime Novo(clsPublicas.eTipoImpressora eImp, clsPublicas.eQualFuncao eFuncao)
        {
            SATImprime oSAT = new SATImprime();
            oSAT.Impressora = eImp;
            oSAT.QualFuncao = eFuncao;
            oSAT.Porta = "USB";
            oSAT.PortaCfg = "9600";
            return oSAT;
        }

        /// <summary>
        /// cTipo is 'V' for a sale file or 'C' for a cancellation. Extract type "C" is set here,
        /// and guillotine 1 produces the final "Corte:TOTAL".
        /// </summary>
        private SATImprime Cupom(string sArq, char cTipo)
        {
            SATImprime oSAT = Novo(clsPublicas.eTipoImpressora.PrintiD, clsPublicas.eQualFuncao.DanfeSAT);
            oSAT.XmlFile = sArq;
            oSAT.XmlTipo = cTipo;
            oSAT.tpExtrato = "C";
            oSAT.tpAcionarGuilhotina = 1;
            return oSAT;
        }

        [Fact]
        public void ImprimeCupomDeVenda()
        {
            // The file is named "AD" + key + ".xml". The cancellation test writes the sale under
            // this same name beside its own file.
            SATImprime oSAT = Cupom(Gravar("AD" + CFeExemplo.ChaveVenda + ".xml", CFeExemplo.Venda()), 'V');

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal("1", oSAT.Codigo);
            Assert.Equal("Comando Executado com Sucesso", oSAT.Mensagem);

            var c = _imp.Chamadas;
            Assert.Equal("Iniciar", c.First());
            Assert.Contains("Fmt:C:CNPJ 12.345.678/0001-95 IE 111.111.111.111" + NL, c);
            Assert.Contains("Fmt:C:RUA A, 10 - SALA 1 - SAO PAULO/SP" + NL, c);
            // Condensed item line, fitted to 64 columns; bold total to 44; payment to 48.
            Assert.Contains("Fmt:C:" + "001 789 DIPIRONA 500MG 2 UN X 5,00(1.50)".PadRight(59) + "10,00" + NL, c);
            // 39 + 5 = 44 columns for the bold total; the plain payment line below is 43 + 5 = 48,
            // with cMP 01 printing as "Dinheiro".
            Assert.Contains("Fmt:B:" + "TOTAL R$".PadRight(39) + "10,00" + NL, c);
            Assert.Contains("Fmt::" + "Dinheiro".PadRight(43) + "20,00" + NL, c);
            Assert.Contains("Barras:" + CFeExemplo.ChaveVenda, c);
            // The QR content is "CFe" + key, dEmi+hEmi, vCFe, the buyer's CPF and
            // assinaturaQRCODE, joined by '|'.
            Assert.Contains("QR:CFe" + CFeExemplo.ChaveVenda + "|20240131153045|10.00|12345678909|QRSIG", c);
            // The cut and the closing call must be the last two entries, in this order.
            Assert.Equal(new[] { "Corte:TOTAL", "Finalizar" }, c.Skip(c.Count - 2));
        }

        // The emitter's municipal registration written with dots and a dash prints in the receipt's own
        // format; the receipt is not lost over it.
        [Fact]
        public void InscricaoMunicipalPontuadaSaiNoCupom()
        {
            // Inserts a municipal registration before cRegTrib. 1.234.567-8 is expected to print
            // as its digits 12345678, zero-padded and grouped as 0000.012.345.678.
            string sVenda = CFeExemplo.Venda().Replace("<cRegTrib>", "<IM>1.234.567-8</IM><cRegTrib>");
            SATImprime oSAT = Cupom(Gravar("AD" + CFeExemplo.ChaveVenda + ".xml", sVenda), 'V');

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Contains(_imp.Chamadas, s => s.StartsWith("Fmt:C:") && s.Contains("IM 0000.012.345.678"));
        }

        [Fact]
        public void ImprimeCancelamentoComOsDadosDoCupomCancelado()
        {
            // Without the sale file beside it, the cancellation prints nothing;
            // DocumentoSemExtratoNaoImprime checks that case.
            Gravar("AD" + CFeExemplo.ChaveVenda + ".xml", CFeExemplo.Venda());
            SATImprime oSAT = Cupom(Gravar("ADC" + CFeExemplo.ChaveCanc + ".xml", CFeExemplo.Cancelamento()), 'C');

            Assert.True(oSAT.ExecutarFuncaoImpressora());

            var c = _imp.Chamadas;
            Assert.Contains("Fmt:B:CANCELAMENTO" + NL, c);
            // Unlike the sale's total line, the cancellation's total line is not padded to a
            // column width.
            Assert.Contains("Fmt:B:TOTAL R$ 10,00" + NL, c);
            // The cancelled coupon's QR code carries the signature read from the sale's own file.
            Assert.Contains("QR:CFe" + CFeExemplo.ChaveVenda + "|20240131160000|10.00|12345678909|QRSIG", c);
            // The cancellation's own QR uses its key, hEmi 160001 from its ide and its QRCANC
            // signature. The QR above takes 160000 from the cancellation's infCFe instead.
            Assert.Contains("QR:CFe" + CFeExemplo.ChaveCanc + "|20240131160001|10.00|12345678909|QRCANC", c);
        }

        /// <summary>
        /// Empty settings and "-C2" both give pin 2, while "1-C2;9600" gives pin 5. On-time 200 and
        /// off-time 250 are fixed, and the drawer call is the only one between Iniciar and
        /// Finalizar.
        /// </summary>
        [Theory]
        [InlineData("", "Pino2")]
        [InlineData("1-C2;9600", "Pino5")]
        [InlineData("-C2", "Pino2")]
        public void AbreGavetaNoPinoDosDadosAdicionais(string sDados, string sPino)
        {
            SATImprime oSAT = Novo(clsPublicas.eTipoImpressora.PrintiD, clsPublicas.eQualFuncao.AcionarGaveta);
            oSAT.DadosAdicionaisCfg = sDados;

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal(new[] { "Iniciar", "Gaveta:" + sPino + ":200:250", "Finalizar" }, _imp.Chamadas);
        }

        [Fact]
        public void ImprimeTextoLivreCortandoNaMarcaENoFim()
        {
            SATImprime oSAT = Novo(clsPublicas.eTipoImpressora.PrintiD, clsPublicas.eQualFuncao.TextoLivre);
            // The "<gui></gui>" line prints no text but causes a partial cut. A second partial cut
            // follows the last line, and each printed line ends with a newline.
            oSAT.asTexto = new[] { "LINHA 1", "<gui></gui>", "LINHA 2" };

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal(new[] { "Iniciar", "Texto:LINHA 1" + NL, "Corte:PARCIAL", "Texto:LINHA 2" + NL, "Corte:PARCIAL", "Finalizar" }, _imp.Chamadas);
        }

        [Fact]
        public void EscolheImpressoraPeloNomeDaConfiguracao()
        {
            SATImprime oSAT = new SATImprime();

            // Names match regardless of case; both "NENHUM" and an unknown name map to
            // TipoSemImpressora.
            Assert.Equal(clsPublicas.eTipoImpressora.PrintiD, oSAT.StrToEnumTipoImpressora("printid"));
            Assert.Equal(clsPublicas.eTipoImpressora.BemaMP4200TH, oSAT.StrToEnumTipoImpressora("BEMAMP4200TH"));
            Assert.Equal(oSAT.TipoSemImpressora, oSAT.StrToEnumTipoImpressora("NENHUM"));
            Assert.Equal(oSAT.TipoSemImpressora, oSAT.StrToEnumTipoImpressora("Impressora X"));
        }

        [Fact]
        public void DescricaoLongaQuebraEm64Colunas()
        {
            // The description has 70 characters. With "001 789 " in front and a trailing space,
            // the item text is 79 characters: the first 64 print alone, and the other 15 start the
            // second line, which is padded to 59 and ends with the value.
            string sDesc = string.Concat(Enumerable.Repeat("ABCDEFGHIJ", 7));
            string sItem = "001 789 " + sDesc + " ";
            SATImprime oSAT = Cupom(Gravar("AD" + CFeExemplo.ChaveVenda + ".xml", CFeExemplo.Venda(sDesc)), 'V');

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Contains("Fmt:C:" + sItem.Substring(0, 64) + NL, _imp.Chamadas);
            Assert.Contains("Fmt:C:" + (sItem.Substring(64) + "2 UN X 5,00(1.50)").PadRight(59) + "10,00" + NL, _imp.Chamadas);
        }

        /// <summary>
        /// Environment 2 prints the coupon number as 000000 and adds three rows of 48 '&gt;'
        /// characters; environment 1 prints 000123 and adds none.
        /// </summary>
        [Theory]
        [InlineData("1", "Extrato No.000123", 0)]
        [InlineData("2", "Extrato No.000000", 3)]
        public void AmbienteDeTesteMarcaOExtrato(string sTpAmb, string sExtrato, int iLinhasTeste)
        {
            SATImprime oSAT = Cupom(Gravar("AD" + CFeExemplo.ChaveVenda + ".xml", CFeExemplo.Venda(sTpAmb: sTpAmb)), 'V');

            Assert.True(oSAT.ExecutarFuncaoImpressora());
            Assert.Contains("Fmt:B:" + sExtrato + NL, _imp.Chamadas);
            Assert.Equal(iLinhasTeste, _imp.Chamadas.Count(s => s == "Fmt::" + new string('>', 48) + NL));
        }

        [Theory]
        [InlineData("nfe")]
        [InlineData("cancelamento sem o cupom de venda")]
        public void DocumentoSemExtratoNaoImprime(string sCaso)
        {
            // Covers an NFe of model 55 and a cancellation whose sale file is absent. Both return
            // false after only opening and closing the printer.
            string sArq = sCaso == "nfe"
                ? Gravar("nota.xml", "<NFe><infNFe Id=\"NFe1\"><ide><mod>55</mod></ide></infNFe></NFe>")
                : Gravar("ADC" + CFeExemplo.ChaveCanc + ".xml", CFeExemplo.Cancelamento());

            Assert.False(Cupom(sArq, 'C').ExecutarFuncaoImpressora());
            Assert.Equal(new[] { "Iniciar", "Finalizar" }, _imp.Chamadas);
        }

        [Theory]
        [InlineData("sem impressora")]
        [InlineData("arquivo xml ausente")]
        [InlineData("texto livre sem linhas")]
        public void DadosInvalidosNaoChegamAImpressora(string sCaso)
        {
            SATImprime oSAT;
            // Three inputs fail validation: no printer type, an XML path that does not exist even
            // though Xml holds a document, and free text with asTexto never set.
            if (sCaso == "sem impressora")
            {
                oSAT = Novo(clsPublicas.eTipoImpressora.Nenhum, clsPublicas.eQualFuncao.AcionarGaveta);
            }
            else if (sCaso == "arquivo xml ausente")
            {
                oSAT = Cupom(Path.Combine(_pasta, "nao_existe.xml"), 'V');
                oSAT.Xml = CFeExemplo.Venda();
            }
            else
            {
                oSAT = Novo(clsPublicas.eTipoImpressora.PrintiD, clsPublicas.eQualFuncao.TextoLivre);
            }

            // Validation fails before the printer is opened, so not even Iniciar is recorded.
            Assert.False(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal("888888", oSAT.Codigo);
            Assert.Equal("Dados para Impressao Invalidos", oSAT.Mensagem);
            Assert.Empty(_imp.Chamadas);
        }

        [Fact]
        public void ModeloSemDriverRespondeEmDesenvolvimento()
        {
            SATImprime oSAT = Novo(clsPublicas.eTipoImpressora.Nenhum, clsPublicas.eQualFuncao.AcionarGaveta);
            // "99" maps to a printer type without a driver, which gives code -500005.
            oSAT.Impressora = oSAT.StrToEnumTipoImpressora("99");

            Assert.False(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal("-500005", oSAT.Codigo);
            Assert.Equal("Impressora: Em Desenvolvimento", oSAT.Mensagem);
        }

        [Theory]
        [InlineData(clsPublicas.eTipoImpressora.DarumaDR700)]
        [InlineData(clsPublicas.eTipoImpressora.ElginI9)]
        [InlineData(clsPublicas.eTipoImpressora.SwedaSI300)]
        public void BibliotecaDoFabricanteAusenteEhInformada(clsPublicas.eTipoImpressora eImp)
        {
            SATImprime oSAT = Novo(eImp, clsPublicas.eQualFuncao.AcionarGaveta);
            // The library path points at a file that does not exist. The message repeats that path
            // in brackets, with code 999999.
            oSAT.DLLName = Path.Combine(_pasta, "nao_existe.dll");

            Assert.False(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal("999999", oSAT.Codigo);
            Assert.Equal("Erro ao Carregar DLL. Verifique [" + oSAT.DLLName + "]", oSAT.Mensagem);
        }

        [Fact]
        public void BematechSemPortaSerialInformaOCanal()
        {
            // With the port "USB" set by Novo, this printer type fails with the
            // communication-channel error -999999.
            SATImprime oSAT = Novo(clsPublicas.eTipoImpressora.BemaMP4200TH, clsPublicas.eQualFuncao.AcionarGaveta);

            Assert.False(oSAT.ExecutarFuncaoImpressora());
            Assert.Equal("-999999", oSAT.Codigo);
            Assert.Equal("Erro no Canal de Comunicacao Com a Impressora", oSAT.Mensagem);
        }
    }
}
