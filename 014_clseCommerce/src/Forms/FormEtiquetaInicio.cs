/*
 * Builds a small fixed dialog in code: a numeric box limited to 1–8, OK and Cancel buttons set as
 * the accept and cancel buttons, and a closing handler that copies the chosen number into
 * _iPosicao.
 */
using System;
using System.Windows.Forms;

namespace clseCommerce.Forms
{
    /// <summary>Asks at which position of the A4 sheet (2 x 4 labels) the printing starts.</summary>
    public class FormEtiquetaInicio : Form
    {
        public int _iPosicao = 1;
        private readonly NumericUpDown numPosicao = new NumericUpDown { Minimum = 1, Maximum = 8, Value = 1, Left = 150, Top = 12, Width = 60 };

        public FormEtiquetaInicio()
        {
            Text = "Etiqueta Inicial";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MaximizeBox = MinimizeBox = false;
            ClientSize = new System.Drawing.Size(240, 80);
            Button btnOk = new Button { Text = "OK", Left = 40, Top = 45, DialogResult = DialogResult.OK };
            Button btnCancelar = new Button { Text = "Cancelar", Left = 130, Top = 45, DialogResult = DialogResult.Cancel };
            Controls.AddRange(new Control[] { new Label { Text = "Iniciar na posição:", Left = 12, Top = 15, Width = 130 }, numPosicao, btnOk, btnCancelar });
            AcceptButton = btnOk;
            CancelButton = btnCancelar;
            // Runs on every close, so _iPosicao takes the box's value even after Cancel. Callers
            // tell the outcome by ShowDialog's result.
            FormClosing += delegate { _iPosicao = (int)numPosicao.Value; };
        }
    }
}
