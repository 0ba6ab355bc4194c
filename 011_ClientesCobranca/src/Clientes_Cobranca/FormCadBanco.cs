/*
 * Edits the collection settings of one account of one bank held by a CadastroBanco. The caller
 * sets the three public fields before showing the form. Loading copies each field listed in
 * aCampos from that account into a text box of the same name, and F12 writes the trimmed boxes
 * back into the same account and then hands the screen to PutConfiguracoes before closing. The
 * whole form is built in code, one label and one box per row of aCampos. F9, by key or button,
 * closes without saving.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Cobranca;

namespace Clientes_Cobranca
{
    /// <summary>
    /// The collection settings of one bank account (FormGerar, F4): the fields that
    /// CadastroBanco keeps per account, saved by F12 through CadastroBanco.PutConfiguracoes.
    /// </summary>
    public class FormCadBanco : Form
    {
        /// <summary>
        /// These must be set before the form loads: Conta indexes with them and fails on a null
        /// holder or an out-of-range position.
        /// </summary>
        public CadastroBanco _oCadastroBanco;
        public int _iPosBanco;
        public int _iPosConta;

        /// <summary>Each field of CadastroBanco.DadosConta that the screen edits, with its caption.</summary>
        private static readonly string[,] aCampos =
        {
            { "sTpCob", "Tipo de Cobrança" }, { "cTpCar", "Tipo de Carteira" }, { "sEspTit", "Espécie do Título" },
            { "sIsTeste", "Fase de Testes (S/N)" }, { "sInstCOB1", "Instrução Cobrança 01" }, { "sInstCOB2", "Instrução Cobrança 02" },
            { "sQtDias", "Quantidade Dias" }, { "sConvenio", "Convênio" }, { "sMultaPerc", "Multa Percentual" },
            { "sJurosMora", "Juros Mora Percentual" }, { "sCodCarteira", "Código Carteira" }, { "sEndereco", "Endereço" },
            { "sToken", "Token" }, { "sBanco", "Banco" }
        };

        private readonly Button F9Button = new Button() { Text = "F9", Name = "F9Button", Size = new Size(71, 30) };
        private readonly Button F12Button = new Button() { Text = "F12", Name = "F12Button", Size = new Size(71, 30) };

        public FormCadBanco()
        {
            this.Text = "Dados Bancários";
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            // Rows are 26 pixels apart, and each box is named after its field so that
            // Controls[name] finds it again on load and on save.
            for (int i = 0; i < aCampos.GetLength(0); i++)
            {
                this.Controls.Add(new Label() { Text = aCampos[i, 1], Location = new Point(10, 13 + i * 26), AutoSize = true });
                this.Controls.Add(new TextBox() { Name = aCampos[i, 0], Location = new Point(170, 10 + i * 26), Width = 300 });
            }
            // The buttons sit below the last row, so 14 rows put them at y = 20 + 14 × 26 = 384,
            // and the client height then follows the buttons.
            F9Button.Location = new Point(170, 20 + aCampos.GetLength(0) * 26);
            F12Button.Location = new Point(250, F9Button.Top);
            F9Button.Click += (s, e) => Close();
            F12Button.Click += F12Button_Click;
            this.Controls.Add(F9Button);
            this.Controls.Add(F12Button);
            this.ClientSize = new Size(480, F9Button.Bottom + 10);
            this.Load += FormCadBanco_Load;
            this.KeyDown += FormCadBanco_KeyDown;
        }

        private CadastroBanco.DadosConta Conta()
        {
            // Looked up afresh on every call from the bank and account positions.
            return _oCadastroBanco.oDadosBanco[_iPosBanco].oDadosConta[_iPosConta];
        }

        private void FormCadBanco_Load(object sender, EventArgs e)
        {
            for (int i = 0; i < aCampos.GetLength(0); i++)
                this.Controls[aCampos[i, 0]].Text = (string)typeof(CadastroBanco.DadosConta).GetField(aCampos[i, 0]).GetValue(Conta());
        }

        private void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                for (int i = 0; i < aCampos.GetLength(0); i++)
                    typeof(CadastroBanco.DadosConta).GetField(aCampos[i, 0]).SetValue(Conta(), this.Controls[aCampos[i, 0]].Text.Trim());
                _oCadastroBanco.PutConfiguracoes(this);
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void FormCadBanco_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview, set in the constructor, lets the form see F9 and F12 even while a text
            // box has focus.
            switch (e.KeyData)
            {
                case Keys.F9:
                    F9Button.PerformClick();
                    break;
                case Keys.F12:
                    F12Button.PerformClick();
                    break;
            }
        }
    }
}
