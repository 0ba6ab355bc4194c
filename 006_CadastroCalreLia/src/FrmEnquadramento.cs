/*
 * Shows a fixed, read-only list of twenty numbered rows in a grid and lets the user pick one. The
 * constructor fills an in-memory ColecaoEnquad before binding it to the grid. The select handler
 * looks the chosen row's number up in that same collection, copies its rates into the shared
 * EnquadramentoSelecionado members, clears Avisos.AvisoEnq and ends the dialog with OK. The exit
 * button instead ends the whole process after confirmation.
 */
using System;
using System.Windows.Forms;

namespace CadastroCalreLia
{
    public partial class FrmEnquadramento : Form
    {
        /// <summary>
        /// Backing list for the grid, filled once in the constructor and searched by Numero on
        /// selection; Find returns the first match, so with duplicate numbers the earlier row wins.
        /// </summary>
        private ColecaoEnquad enqColecao = new ColecaoEnquad();
        public FrmEnquadramento()
        {
            InitializeComponent();

            Preenche();

            // Set before DataSource so the grid shows only the two designer columns, bound to
            // Numero and RecBruta; the rate fields stay in the objects but are not displayed.
            this.grdEnq.AutoGenerateColumns = false;
            this.grdEnq.DataSource = enqColecao;
            this.grdEnq.Update();
            this.grdEnq.Refresh();
        }

        /// <summary>
        /// Builds one Enquadramento from its arguments and appends it, so rows appear in call
        /// order; Descricao becomes the RecBruta text shown in the second column.
        /// </summary>
        private void PreencheGrid(int ID, string Descricao, Double aliquota, double IRPJ, double CSLL,
           double COFINS, double PIS, double CPP, double ICMS)
        {
            Enquadramento enquad = new Enquadramento();

            enquad.Numero = ID;
            enquad.RecBruta = Descricao;
            enquad.Aliquota = aliquota;
            enquad.IRPJ = IRPJ;
            enquad.CSLL = CSLL;
            enquad.COFINS = COFINS;
            enquad.PIS = PIS;
            enquad.CPP = CPP;
            enquad.ICMS = ICMS;

            enqColecao.Add(enquad);
        }

        private void Preenche()
        {
            // Here the aliquota equals the sum of the six later rates, 0 + 0 + 0 + 0 + 2.75 + 1.25
            // = 4.00; row 2 likewise gives 0.86 + 2.75 + 1.86 = 5.47.
            PreencheGrid(1, "Até 180.000,00", 4.00, 0.00, 0.00, 0.00, 0.00, 2.75, 1.25);
            PreencheGrid(2, "De 180.000,01 a 360.000,00", 5.47, 0.00, 0.00, 0.86, 0.00, 2.75, 1.86);
            PreencheGrid(3, "De 360.000,01 a 540.000,00", 6.84, 0.27, 0.31, 0.95, 0.23, 2.75, 2.33);
            PreencheGrid(4, "De 540.000,01 a 720.000,00", 7.54, 0.35, 0.35, 1.04, 0.25, 2.99, 2.56);
            PreencheGrid(5, "De 720.000,01 a 900.000,00", 7.60, 0.35, 0.35, 1.05, 0.25, 3.02, 2.58);
            PreencheGrid(6, "De 900.000,01 a 1.080.000,00", 8.28, 0.38, 0.38, 1.15, 0.27, 3.28, 2.82);
            PreencheGrid(7, "De 1.080.000,01 a 1.260.000,00", 8.36, 0.39, 0.39, 1.16, 0.28, 3.30, 2.84);
            PreencheGrid(8, "De 1.260.000,01 a 1.440.000,00", 8.45, 0.39, 0.39, 1.17, 0.28, 3.35, 2.87);
            PreencheGrid(9, "De 1.440.000,01 a 1.620.000,00", 9.03, 0.42, 0.42, 1.25, 0.30, 3.57, 3.07);
            PreencheGrid(10, "De 1.620.000,01 a 1.800.000,00", 9.12, 0.43, 0.43, 1.26, 0.30, 3.60, 3.10);
            PreencheGrid(11, "De 1.800.000,01 a 1.980.000,00", 9.95, 0.46, 0.46, 1.38, 0.33, 3.94, 3.38);
            PreencheGrid(12, "De 1.980.000,01 a 2.160.000,00", 10.04, 0.46, 0.46, 1.39, 0.33, 3.99, 3.41);
            PreencheGrid(13, "De 2.160.000,01 a 2.340.000,00", 10.13, 0.47, 0.47, 1.40, 0.33, 4.01, 3.45);
            PreencheGrid(14, "De 2.340.000,01 a 2.520.000,00", 10.23, 0.47, 0.47, 1.42, 0.34, 4.05, 3.48);
            PreencheGrid(15, "De 2.520.000,01 a 2.700.000,00", 10.32, 0.48, 0.48, 1.43, 0.34, 4.08, 3.51);
            PreencheGrid(16, "De 2.700.000,01 a 2.880.000,00", 11.23, 0.52, 0.52, 1.56, 0.37, 4.44, 3.82);
            PreencheGrid(17, "De 2.880.000,01 a 3.060.000,00", 11.32, 0.52, 0.52, 1.57, 0.37, 4.49, 3.85);
            PreencheGrid(18, "De 3.060.000,01 a 3.240.000,00", 11.42, 0.53, 0.53, 1.58, 0.38, 4.52, 3.88);
            PreencheGrid(19, "De 3.240.000,01 a 3.420.000,00", 11.51, 0.53, 0.53, 1.60, 0.38, 4.56, 3.91);
            PreencheGrid(20, "De 3.420.000,01 a 3.600.000,00", 11.61, 0.54, 0.54, 1.60, 0.38, 4.60, 3.95);
        }

        private void btnSair_Click_1(object sender, EventArgs e)
        {
            // Environment.Exit(0) ends the whole process, not only this dialog, so the caller
            // never receives a DialogResult.
            if (MessageBox.Show("Deseja sair da aplicação?", "Confirmação", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                Environment.Exit(0);
        }

        private void btnSelecionar_Click(object sender, EventArgs e)
        {
            // The number is read from the ID column, which is bound to Numero, and is then matched
            // against the collection rather than taken from the row's bound object.
            int valor = Convert.ToInt32(grdEnq.Rows[grdEnq.CurrentCell.RowIndex].Cells["ID"].Value);

            // Acha o enquadramento selecionado.
            Enquadramento obj = enqColecao.Find(
                delegate(Enquadramento item)
                {
                    return item.Numero == valor;
                });

            // Only the number and the rates are copied; RecBruta is not, so readers of
            // EnquadramentoSelecionado get no description text.
            EnquadramentoSelecionado.Numero = obj.Numero;
            EnquadramentoSelecionado.Aliquota = obj.Aliquota;
            EnquadramentoSelecionado.IRPJ = obj.IRPJ;
            EnquadramentoSelecionado.CSLL = obj.CSLL;
            EnquadramentoSelecionado.COFINS = obj.COFINS;
            EnquadramentoSelecionado.PIS = obj.PIS;
            EnquadramentoSelecionado.CPP = obj.CPP;
            EnquadramentoSelecionado.ICMS = obj.ICMS;

            Avisos.AvisoEnq = "";

            // Fecha o form.
            this.DialogResult = DialogResult.OK;
        }
    }
}
