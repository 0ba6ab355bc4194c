// Stand-in for the DataMatrix.net encoder, which NuGet does not serve. It holds only what 012
// BarrasQrCode calls, and hands the symbol encoding on to ZXing.Net; the drawing is its own.
using System.Collections.Generic;
using System.Drawing;
using ZXing;
using ZXing.Common;
using ZXing.Datamatrix.Encoder;

namespace DataMatrix.net
{
    public enum DmtxScheme { DmtxSchemeC40 }

    public class DmtxImageEncoderOptions
    {
        public Color ForeColor = Color.Black;
        public Color BackColor = Color.White;
        /// <summary>Pixels a module.</summary>
        public int ModuleSize = 5;
        /// <summary>Pixels of blank border on each side.</summary>
        public int MarginSize = 10;
        public DmtxScheme Scheme = DmtxScheme.DmtxSchemeC40;
    }

    public class DmtxImageEncoder
    {
        public Bitmap EncodeImage(string val, DmtxImageEncoderOptions options)
        {
            var hints = new Dictionary<EncodeHintType, object>
            {
                { EncodeHintType.DATA_MATRIX_DEFAULT_ENCODATION, Encodation.C40 },
                { EncodeHintType.DATA_MATRIX_SHAPE, SymbolShapeHint.FORCE_SQUARE }
            };
            BitMatrix m = new MultiFormatWriter().encode(val, BarcodeFormat.DATA_MATRIX, 0, 0, hints);
            int s = options.ModuleSize, border = options.MarginSize;
            var bmp = new Bitmap(m.Width * s + 2 * border, m.Height * s + 2 * border);
            using (var g = Graphics.FromImage(bmp))
            using (var fore = new SolidBrush(options.ForeColor))
            {
                g.Clear(options.BackColor);
                for (int y = 0; y < m.Height; y++)
                    for (int x = 0; x < m.Width; x++)
                        if (m[x, y]) g.FillRectangle(fore, border + x * s, border + y * s, s, s);
            }
            return bmp;
        }
    }
}
