using System;
using System.Windows.Forms;

namespace Estoque_Imprime
{
    /// <summary>
    /// The stock reports picker that 060 FormEstoque's Imprime opens: each button opens FormProdVenc
    /// with the report's type ("P", "N", "B" or "A").
    /// </summary>
    public partial class FrmEscolha : Form
    {
        public FrmEscolha()
        {
            InitializeComponent();
        }

        private void Relatorio(string sTipo)
        {
            try
            {
                using (FormProdVenc oRelatorio = new FormProdVenc())
                {
                    oRelatorio._sTipo = sTipo;
                    oRelatorio.ShowDialog(this);
                }
            }
            catch (Exception Ex)
            {
                MessageBox.Show(Ex.Message, "Erro FrmEscolha", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void VencidosButton_Click(object sender, EventArgs e) { Relatorio("P"); }
        private void NivelButton_Click(object sender, EventArgs e) { Relatorio("N"); }
        private void PbmButton_Click(object sender, EventArgs e) { Relatorio("B"); }
        private void ProdutosButton_Click(object sender, EventArgs e) { Relatorio("A"); }
    }
}
