/*
 * A small menu form built in code. F2 or F3, by key or button, passes that button's Tag, "Gerar"
 * or "Receber", to ControlCobranca.Controle together with _oTela, or with this form when _oTela is
 * null. The menu then closes, whether that call succeeded or failed. F9 closes it without doing
 * anything.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Clientes_Cobranca
{
    /// <summary>
    /// The collection menu that 060 Cliente → Cobrança opens: F2 generates a remittance
    /// (ControlCobranca "Gerar", FormGerar), F3 reads a bank's return file ("Receber", FormBanco);
    /// F9 leaves. _oTela is the screen that opened it, which owns the screens chosen here.
    /// </summary>
    public class FormEscolha : Form
    {
        /// <summary>
        /// The caller sets this before showing the menu; when it is null, the menu passes itself
        /// instead.
        /// </summary>
        public Form _oTela;

        private readonly Button GerarButton = new Button() { Text = "F2 - Gerar Remessa", Name = "GerarButton", Tag = "Gerar", Location = new Point(10, 10), Size = new Size(200, 30) };
        private readonly Button ReceberButton = new Button() { Text = "F3 - Receber Retorno", Name = "ReceberButton", Tag = "Receber", Location = new Point(10, 46), Size = new Size(200, 30) };
        private readonly Button F9Button = new Button() { Text = "F9", Name = "F9Button", Location = new Point(75, 90), Size = new Size(71, 30) };

        public FormEscolha()
        {
            this.Text = "Cobrança";
            // KeyPreview routes the F keys to FormEscolha_KeyDown, whichever button has focus.
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.ClientSize = new Size(220, 130);
            GerarButton.Click += Escolha_Click;
            ReceberButton.Click += Escolha_Click;
            F9Button.Click += (s, e) => Close();
            this.Controls.AddRange(new Control[] { GerarButton, ReceberButton, F9Button });
            this.KeyDown += FormEscolha_KeyDown;
        }

        private void Escolha_Click(object sender, EventArgs e)
        {
            try
            {
                // The Tag on each button selects the operation, which is how both buttons share
                // this one handler.
                new ControlCobranca().Controle((string)((Button)sender).Tag, _oTela ?? this);
            }
            catch (Exception ex)
            {
                // An error is only shown here; the menu still closes below, so the user returns to
                // the calling screen either way.
                MessageBox.Show(_oTela, ex.Message, "Erro Cobrança", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            Close();
        }

        private void FormEscolha_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyData)
            {
                case Keys.F2:
                    GerarButton.PerformClick();
                    break;
                case Keys.F3:
                    ReceberButton.PerformClick();
                    break;
                case Keys.F9:
                    F9Button.PerformClick();
                    break;
            }
        }
    }
}
