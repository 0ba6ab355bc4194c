/*
 * Turns a string into a drawn symbol with one of three libraries: a QR code through QRCoder, a
 * Data Matrix through DataMatrix.net, or a Code 128 bar code through Zen.Barcode. QrCodePadrao
 * adds a step before drawing. It reads an INI switch, looks up a module's entry in a
 * clsQrCodeSistema table, and returns the drawn image together with the placement values from that
 * entry. Every method catches any failure and throws a new Exception carrying the method's label
 * and the inner message.
 */
using System;
using System.Drawing;

namespace clsBarrasQrCode
{
    public class BarrasQrCode
    {
        /// <summary>
        /// Cria QRCode do texto passado como parametro ("dados")
        /// </summary>
        /// <param name="pixelsPerModule">Tamanho do pixel, não da imagem</param>
        public Bitmap QrCode(string sDados, int pixelsPerModule)
        {
            Bitmap bmpRetorno = null;
            try
            {
                QRCoder.QRCodeGenerator qrGenerator = new QRCoder.QRCodeGenerator();
                // Error-correction level Q lets the code still be read with about a quarter of its
                // codewords damaged, at the cost of a denser symbol than levels L or M.
                QRCoder.QRCodeData qrCodeData = qrGenerator.CreateQrCode(sDados, QRCoder.QRCodeGenerator.ECCLevel.Q);
                QRCoder.QRCode qrCode = new QRCoder.QRCode(qrCodeData);
                // Each module is drawn as a square of pixelsPerModule pixels, so the image side
                // grows linearly with it: doubling it doubles both width and height.
                bmpRetorno = qrCode.GetGraphic(pixelsPerModule);
            }

            catch(Exception ex)
            {
                bmpRetorno = null;
                // Only the message text goes into the new exception; the original exception object
                // is not attached as the inner exception.
                throw new Exception("QrCode: \n" + ex.Message);
            }
            return bmpRetorno;
        }

        public Bitmap QrCodeDataMatrix(string sDados)
        {
            Bitmap bmpRetorno = null;
            try
            {

                DataMatrix.net.DmtxImageEncoder enc = new DataMatrix.net.DmtxImageEncoder();
                DataMatrix.net.DmtxImageEncoderOptions options = new DataMatrix.net.DmtxImageEncoderOptions();
                options.ForeColor = System.Drawing.Color.Black;
                options.BackColor = System.Drawing.Color.White;
                options.ModuleSize =3;
                options.MarginSize = 3;

                // C40 packs uppercase letters, digits and space densely, so other characters cost
                // more space in the symbol.
                options.Scheme = DataMatrix.net.DmtxScheme.DmtxSchemeC40;
                // new Bitmap copies the encoded image, so the copy is still valid after the using
                // block disposes the encoder's image.
                using (Image imgEnc = enc.EncodeImage(sDados, options))
                    bmpRetorno = new Bitmap(imgEnc);
            }
            catch (Exception ex)
            {
                bmpRetorno = null;
                throw new Exception("Erro ao Gerar QrCodeDataMatrix: \n" + ex.Message);
            }
            return bmpRetorno;
        }

        /// <summary>
        /// Carries a drawn image along with the payload and the Location, Width and Height copied
        /// from the matching table entry, so the caller knows where to place it.
        /// </summary>
        public class PositionImage
        {
            public Bitmap BitMap;
            public Point Location;
            public string Dados;
            public int Height;
            public int Width;
        }

        public PositionImage QrCodePadrao(clsQrCodeSistema.enumModulos enumModulos)
        {
            PositionImage PosicaoImg = null;
            clsQrCodeSistema pobjClsQrCode;
            Zen.Barcode.CodeQrBarcodeDraw QrCode;
            // Starts as "S" and goes to the INI call by reference. Only a value of exactly "S"
            // after that call leads to drawing; any other value makes the method return null.
            string pDados = "S";


            try
            {
                int i = -1;
                //Liga/Desliga o QrCode padrao
                Auxiliares.Publicas.objINI.VarInis("Barras", "QrCode Sistema", ref pDados, ".\\online.ini", "RW");
                if (pDados == "S")
                {
                    Zen.Barcode.BarcodeMetricsQr oBMQR = new Zen.Barcode.BarcodeMetricsQr();
                    pobjClsQrCode = new clsQrCodeSistema();
                    // FindIndex returns -1 when no entry matches. An alias such as Caixa has the
                    // same value as FenreLix, so it finds that entry.
                    i = pobjClsQrCode.lstURL.FindIndex(oItem => oItem.Codigo == enumModulos);
                    if (i > -1)
                    {
                        PosicaoImg = new PositionImage();
                        QrCode = new Zen.Barcode.CodeQrBarcodeDraw();
                        QrCode = Zen.Barcode.BarcodeDrawFactory.CodeQr;
                        /* draw with no special options*/
                        using (Image imgQr = QrCode.Draw(pobjClsQrCode.lstURL[i].Dados, 50, 2))
                            PosicaoImg.BitMap = new Bitmap(imgQr);
                        if (PosicaoImg != null)
                        {
                            PosicaoImg.Dados = pobjClsQrCode.lstURL[i].Dados;
                            PosicaoImg.Height = pobjClsQrCode.lstURL[i].Height;
                            PosicaoImg.Location = pobjClsQrCode.lstURL[i].Location;
                            PosicaoImg.Width = pobjClsQrCode.lstURL[i].Width;
                        }
                    }//if (i > -1)
                }//if (pDados == "S")
            }
            catch (Exception ex)
            {
                PosicaoImg = null;
                throw new Exception("Erro ao Gerar QrCodePadrao: \n" + ex.Message);
            }
            return PosicaoImg;
        }//QrCodePadrao()


        public Image Barras128(string sDados, int maxBarHeight)
        {
            System.Drawing.Image Barra128 = null;
            try
            {
                // This factory instance appends the Code 128 check character itself, so sDados
                // must not already include one.
                Zen.Barcode.Code128BarcodeDraw cdBarras = Zen.Barcode.BarcodeDrawFactory.Code128WithChecksum;
                Barra128 = cdBarras.Draw(sDados, maxBarHeight);
            }
            catch (Exception ex)
            {
                throw new Exception("Erro ao Gerar Barras128: \n" + ex.Message);
            }
            return Barra128;
        }

    }//class BarrasQrCode
}
