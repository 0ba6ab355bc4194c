/*
 * Renders codes with BarrasQrCode and decodes them again with ZXing's BarcodeReader to show each
 * one carries the text it was given. The tests also check Barras128's error message for text it
 * cannot encode. Finally, they check that QrCodePadrao follows the QrCode Sistema switch in
 * online.ini in the current directory.
 */
using System;
using System.Drawing;
using System.IO;
using clsBarrasQrCode;
using Xunit;
using ZXing;

namespace Tests.P012
{
    public class BarrasQrCodeTests
    {
        static string Read(Image image, BarcodeFormat format)
        {
            // The reader looks only for the expected format, and TryHarder spends more effort on a
            // clean rendered image.
            var reader = new BarcodeReader { Options = { PossibleFormats = new[] { format }, TryHarder = true } };
            // Returns null when nothing is decoded, so a failed read shows up as a mismatch with
            // the expected text.
            return reader.Decode(new Bitmap(image))?.Text;
        }

        // Job: the Pix payment QR code carries the payload it was given.
        [Fact]
        public void QrCode_ReadsBackAsItsText()
        {
            const string pix = "00020126360014BR.GOV.BCB.PIX0114+5511999999999520400005303986540510.005802BR5913LOJA TESTE6009SAO PAULO62070503***6304ABCD";
            Bitmap qr = new BarrasQrCode().QrCode(pix, 4);
            Assert.Equal(pix, Read(qr, BarcodeFormat.QR_CODE));
        }

        // Job: the shipping label's DataMatrix and Code 128 bars (CEP, tracking code).
        [Fact]
        public void LabelCodes_ReadBackAsTheirText()
        {
            var barras = new BarrasQrCode();
            Assert.Equal("01310100DL760237272BR", Read(barras.QrCodeDataMatrix("01310100DL760237272BR"), BarcodeFormat.DATA_MATRIX));

            Image bars = barras.Barras128("DL760237272BR", 50);
            // The height argument becomes the image height exactly.
            Assert.Equal(50, bars.Height);
            Assert.Equal("DL760237272BR", Read(bars, BarcodeFormat.CODE_128));
        }

        [Fact]
        public void Barras128_TextOutsideCode128_FailsWithItsName()
        {
            // Ç and Ã cannot be encoded as Code 128, so the call throws a plain Exception with the
            // method's prefix.
            var ex = Assert.Throws<Exception>(() => new BarrasQrCode().Barras128("AÇÃO", 50));
            Assert.StartsWith("Erro ao Gerar Barras128: \n", ex.Message);
        }

        // Job: the help QR code of a menu screen, switched by [Barras] "QrCode Sistema" in
        // online.ini; the point of sale asks for it as Caixa.
        [Fact]
        public void QrCodePadrao_FollowsTheSwitchInOnlineIni()
        {
            string ini = Path.Combine(Environment.CurrentDirectory, "online.ini");
            // Any existing online.ini is saved, then rewritten or deleted in the finally block, so
            // the test leaves the folder as it found it.
            string saved = File.Exists(ini) ? File.ReadAllText(ini) : null;
            try
            {
                File.WriteAllText(ini, "[Barras]\r\nQrCode Sistema=S\r\n");
                var pos = new BarrasQrCode().QrCodePadrao(clsQrCodeSistema.enumModulos.Caixa);
                Assert.Equal("http://www.empresa.example/", pos.Dados);
                Assert.Equal(new Point(260, 410), pos.Location);
                Assert.Equal(104, pos.Width);
                Assert.Equal(101, pos.Height);
                Assert.Equal(pos.Dados, Read(pos.BitMap, BarcodeFormat.QR_CODE));

                Assert.Equal("https://suporte.example/kb/produto",
                    new BarrasQrCode().QrCodePadrao(clsQrCodeSistema.enumModulos.Produto).Dados);

                File.WriteAllText(ini, "[Barras]\r\nQrCode Sistema=N\r\n");
                // With the switch at N, QrCodePadrao returns null.
                Assert.Null(new BarrasQrCode().QrCodePadrao(clsQrCodeSistema.enumModulos.Estoque));
            }
            finally
            {
                if (saved == null) File.Delete(ini); else File.WriteAllText(ini, saved);
            }
        }
    }
}
