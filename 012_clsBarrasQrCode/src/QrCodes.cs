using System.Drawing;

namespace clsBarrasQrCode
{
    public class QrCodes
    {
        /// <summary>
        /// Defaults to EvteVik, so an entry built with the parameterless constructor matches
        /// that module until Codigo is set.
        /// </summary>
        public clsQrCodeSistema.enumModulos Codigo = clsQrCodeSistema.enumModulos.EvteVik;
        public string Dados;
        public int Height;
        public Point Location;
        public int Width;
        public QrCodes() { }
        /// <summary>
        /// Leaves Height, Width and Location at zero, which gives a zero-size box if such an entry
        /// is placed on screen.
        /// </summary>
        public QrCodes(clsQrCodeSistema.enumModulos pCodigo, string pDados)
        {
            this.Codigo = pCodigo;
            this.Dados = pDados;
        }

        public QrCodes(clsQrCodeSistema.enumModulos pCodigo, string pDados, int pHeight, Point pLocation, int pWidth)
        {
            this.Codigo = pCodigo;
            this.Dados = pDados;
            this.Height = pHeight;
            this.Location = pLocation;
            this.Width = pWidth;
        }
    }
}
