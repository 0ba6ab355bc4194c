using System;
using System.Drawing;
using System.Windows.Forms;

namespace TelteVo.Forms
{
    /// <summary>
    /// Shows the NF-e built from an export file before it is sent: Enviar answers OK, Cancelar or Esc
    /// cancels. F9Button is the one the integrator turns off under the Invoicy web service; no file
    /// says what it does, so it does nothing here.
    /// </summary>
    public class FormExibirDadosNFe : Form
    {
        public ClassNota.Invoicy.Envio _oXMLEnvio;
        public readonly Button F9Button = new Button { Text = "F9", AutoSize = true };
        readonly TextBox txtXML = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false };

        public FormExibirDadosNFe()
        {
            Text = "Dados da NFe para Envio";
            ClientSize = new Size(720, 480);
            StartPosition = FormStartPosition.CenterParent;
            var btnEnviar = new Button { Text = "Enviar", DialogResult = DialogResult.OK, AutoSize = true };
            var btnCancelar = new Button { Text = "Cancelar", DialogResult = DialogResult.Cancel, AutoSize = true };
            var pnlBotoes = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 40 };
            pnlBotoes.Controls.AddRange(new Control[] { btnCancelar, btnEnviar, F9Button });
            Controls.Add(txtXML);
            Controls.Add(pnlBotoes);
            AcceptButton = btnEnviar;
            CancelButton = btnCancelar;
            Load += (s, e) => txtXML.Text = ClassNota.clsInvoicy.Gerar(_oXMLEnvio).Replace("><", ">" + Environment.NewLine + "<");
        }
    }
}
