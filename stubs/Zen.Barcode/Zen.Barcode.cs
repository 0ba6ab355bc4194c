// Stand-in for the Zen.Barcode drawing library, which NuGet does not serve. It holds only what
// 012 BarrasQrCode calls, and hands the symbol encoding on to ZXing.Net; the drawing of the
// bars is its own.
using System.Collections.Generic;
using System.Drawing;
using ZXing;
using ZXing.Common;

namespace Zen.Barcode
{
    public static class BarcodeDrawFactory
    {
        public static CodeQrBarcodeDraw CodeQr { get; } = new CodeQrBarcodeDraw();
        public static Code128BarcodeDraw Code128WithChecksum { get; } = new Code128BarcodeDraw();
    }

    /// <summary>Options of a QR symbol; the drawers use ZXing's defaults.</summary>
    public class BarcodeMetricsQr
    {
    }

    public class CodeQrBarcodeDraw
    {
        /// <summary>
        /// The QR symbol of the text, scale pixels a module, with a four-module quiet zone; a
        /// square symbol has no bar height, so maxBarHeight is not used.
        /// </summary>
        public Image Draw(string text, int maxBarHeight, int scale)
        {
            var hints = new Dictionary<EncodeHintType, object> { { EncodeHintType.MARGIN, 4 } };
            BitMatrix m = new MultiFormatWriter().encode(text, BarcodeFormat.QR_CODE, 0, 0, hints);
            return Bars.Draw(m, scale, scale, m.Height);
        }
    }

    public class Code128BarcodeDraw
    {
        /// <summary>
        /// The Code 128 bars of the text with their check character, one pixel a module and
        /// maxBarHeight pixels high.
        /// </summary>
        public Image Draw(string text, int maxBarHeight)
        {
            BitMatrix m = new MultiFormatWriter().encode(text, BarcodeFormat.CODE_128, 0, 0);
            return Bars.Draw(m, 1, maxBarHeight, 1);
        }
    }

    static class Bars
    {
        // Paints the first `rows` rows of the matrix, each module w by h pixels, black on white.
        internal static Image Draw(BitMatrix m, int w, int h, int rows)
        {
            var bmp = new Bitmap(m.Width * w, rows * h);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                for (int y = 0; y < rows; y++)
                    for (int x = 0; x < m.Width; x++)
                        if (m[x, y]) g.FillRectangle(Brushes.Black, x * w, y * h, w, h);
            }
            return bmp;
        }
    }
}
