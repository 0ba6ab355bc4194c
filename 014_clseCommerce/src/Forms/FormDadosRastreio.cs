/*
 * Modal dialog that collects shipment tracking data for an order. The caller sets oDadosPedido
 * before showing it. Load cancels when the order's key fields are blank; otherwise it pre-fills
 * the dispatch date with the current time. F12 (key or button) checks that a carrier and a
 * convertible date were entered, copies the four fields into oDadosPedido and returns OK, while F9
 * returns Cancel. A form-level KeyDown handler turns Enter into moving to the next field, and
 * WndProc intercepts two window messages.
 */
using System;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using static clseCommerce.eCommerce;
using Auxiliares;
using clsCorreios;

namespace clseCommerce.Forms
{
    public class FormDadosRastreio : Form
    {
        /// <summary>
        /// Must be set by the caller before the form loads. Load cancels if it is null or lacks
        /// DtOrcamento, NroOrcamento or idePedido, and F12 writes the entered values back into this
        /// same object.
        /// </summary>
        public DadosPedido oDadosPedido;
        private System.ComponentModel.IContainer components;

        internal Label lblMiddleLineBottom;
        internal Label lblBottomLine;
        internal Label lblTopLine;
        internal Label lblRightLine;
        internal Label lblLeftLine;
        internal Button F9Button;
        internal ToolTip ToolTip1;
        internal Button F12Button;
        internal TextBox textBoxURLRastreio;
        internal Label LabelURLRastreio;
        internal MaskedTextBox MaskedTextBoxDataHoraDespacho;
        internal Label LabelDataHoraDespacho;
        internal TextBox textBoxCodigoRastreio;
        internal Label LabelCodigoRastreio;
        internal Label LabelTransporte;
        internal TextBox textBoxTransporte;

        public FormDadosRastreio()
            : base()
        {
            InitializeComponent();
            // Needed so the form's KeyDown handler sees Enter, F9 and F12 before the focused
            // control does.
            KeyPreview = true;
            MinimizeBox = true;
            ShowIcon = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Dados Rastreio";
            // Taken after InitializeComponent has sized the form, so the window can't be shrunk
            // below its designed size.
            MinimumSize = new Size(Width, Height);
            ShowInTaskbar = false;

            // Labels stay pinned left while text boxes stretch horizontally on resize. The masked
            // date box is not a TextBox subclass, so it keeps its default anchor here, as do both
            // buttons until F9Button is set below.
            foreach (Control F in this.Controls)
            {
                if (F is Label)
                {
                    ((Label)F).Anchor = AnchorStyles.Left;
                }
                else if (F is TextBox)
                {
                    ((TextBox)F).Anchor = (AnchorStyles.Left | AnchorStyles.Right);
                }
            }
            textBoxTransporte.CharacterCasing = CharacterCasing.Upper;
            // These must run after the loop: the line labels were set to Left-only there and are
            // overridden here to follow the form's edges.
            lblTopLine.Anchor = (AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right);
            lblLeftLine.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left);
            lblRightLine.Anchor = (AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right);
            lblMiddleLineBottom.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            lblBottomLine.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right);
            F9Button.Anchor = AnchorStyles.Bottom;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams myParams = base.CreateParams;
                myParams.ClassStyle = myParams.ClassStyle | 0x200;
                return myParams;
            }
        }

        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 0x47:
                    {
                        // Reactivates the form only when it is the last entry in OpenForms, is not
                        // focused, and the message targets its own handle.
                        if (Application.OpenForms[Application.OpenForms.Count - 1].Name == this.Name)
                        {
                            if (this.Focused == false && m.HWnd == this.Handle)
                            {
                                this.Activate();
                            }
                        }
                        break;
                    }
                case 0x0112:
                    {
                        if (m.WParam.ToInt32() == 61472)
                        {
                            // Se executar o Desktop na janela principal minimisa na barra de tarefas
                            Publicas.objAUX.MostrarDesktop();
                            // Returning here skips base.WndProc, so the default handling of this
                            // command never runs.
                            return;
                        }
                        break;
                    }
            }
            base.WndProc(ref m);
        }

        private bool Desenhar()
        {
            // Uses the same day/month/year hour:minute:second layout as the mask, so the text
            // fills it exactly.
            MaskedTextBoxDataHoraDespacho.Text = System.DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss");
            return true;
        }

        private bool ValidarData()
        {
            bool Retorno = false;
            try
            {
                // Stripping the separators and spaces detects an untouched mask. An empty one
                // returns false with no message, while text that fails to convert shows an error
                // and also returns false.
                if ((MaskedTextBoxDataHoraDespacho.Text.Replace("/", "").Replace(":", "").Replace(" ", "").Trim() != ""))
                {
                    DateTime Dia = Convert.ToDateTime(MaskedTextBoxDataHoraDespacho.Text);
                    string DataF = Dia.ToString("dd/MM/yyyy HH:mm:ss");
                    Retorno = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "ValidarData: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return Retorno;
        }

        private void dgvDados_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
        }
        private void F9Button_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void F12Button_Click(object sender, EventArgs e)
        {
            // Only the carrier is required here; tracking code and URL may be left blank and are
            // stored trimmed.
            if (textBoxTransporte.Text.Trim() == "")
            {
                MessageBox.Show(this, "Necessário Informar o Transportador !", "Atenção",  MessageBoxButtons.OK, MessageBoxIcon.Information);
                textBoxTransporte.Focus();
                textBoxTransporte.Select();
                return;
            }
            if (ValidarData() == false)
            {
                MessageBox.Show(this, "Necessário Informar a Data do Despacho !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                MaskedTextBoxDataHoraDespacho.Focus();
                MaskedTextBoxDataHoraDespacho.Select();
                return;
            }
            oDadosPedido.TransportadoraNome = textBoxTransporte.Text.Trim();
            oDadosPedido.DataDespacho = Auxiliares.Publicas.objDATA.CToST(MaskedTextBoxDataHoraDespacho.Text);
            oDadosPedido.CodigoRastreio = textBoxCodigoRastreio.Text.Trim();
            oDadosPedido.TransportadoraURL = textBoxURLRastreio.Text.Trim();
            // Reached only after both checks pass, so a modal caller that gets OK can rely on
            // oDadosPedido having been filled.
            DialogResult = DialogResult.OK;
        }

        private void FormDadosRastreio_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key pressed together with Ctrl, Alt or Shift is ignored entirely.
            if ((int)e.Modifiers == (int)Keys.None)
            {
                switch (e.KeyCode)
                {
                    case Keys.Enter:
                        Control Controle = null;
                        Boolean Sair = true;
                        Controle = this.ActiveControl;
                        if ((Controle is TextBox))
                        {
                            e.Handled = true;
                            e.SuppressKeyPress = true;
                            // Enter in the URL box jumps to the confirm button instead of the next
                            // control in tab order. A further Enter then reaches the button
                            // unhandled and clicks it.
                            if ((Controle == textBoxURLRastreio))
                            {
                                Sair = false;
                                F12Button.Focus();
                                F12Button.Select();
                            }
                        }
                        else if ((Controle == MaskedTextBoxDataHoraDespacho))
                        {
                            e.Handled = true;
                            e.SuppressKeyPress = true;
                        }
                        else
                        {
                            // For any other control, such as a button, Enter is left unhandled so
                            // the control keeps its normal behaviour.
                            Sair = false;
                        }
                        if (Sair == true)
                        {
                            // Arguments mean forward, tab stops only, nested controls included,
                            // wrapping from the last control back to the first.
                            this.SelectNextControl(this.ActiveControl, true, true, true, true);
                            break;
                        }
                        break;
                    case Keys.F9:
                        F9Button_Click(sender, new EventArgs());
                        break;
                    case Keys.F12:
                        F12Button_Click(sender, new EventArgs());
                        break;
                }
            }
        }

        private void FormDadosRastreio_Load(object sender, EventArgs e)
        {
            try
            {
                // Sai na hora se não informar os parametros
                if ((oDadosPedido == null) || ((oDadosPedido.DtOrcamento ?? "").Trim() == "")
                    || ((oDadosPedido.NroOrcamento ?? "").Trim() == "") || ((oDadosPedido.idePedido ?? "").Trim() == "")
                    )
                {
                    // Setting DialogResult during Load of a modal dialog closes it at once, so the
                    // caller sees Cancel.
                    DialogResult = DialogResult.Cancel;
                    return;
                }
                Desenhar();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro FormDadosRastreio_Load", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // Close without a DialogResult leaves a modal caller with the default Cancel
                // result.
                Close();
            }
        }

        private void dgvDados_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
        }

        protected override void Dispose(bool disposing)
        {
            // The designer container owns the tooltip, so disposing it releases that component
            // too.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Tab order runs carrier, date, code, URL, then F9 and F12. The carrier, code and URL
        /// boxes cap input at 20, 30 and 255 characters. The date mask's leading hour digit is
        /// optional.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDadosRastreio));
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.F9Button = new System.Windows.Forms.Button();
            this.F12Button = new System.Windows.Forms.Button();
            this.textBoxURLRastreio = new System.Windows.Forms.TextBox();
            this.LabelURLRastreio = new System.Windows.Forms.Label();
            this.MaskedTextBoxDataHoraDespacho = new System.Windows.Forms.MaskedTextBox();
            this.LabelDataHoraDespacho = new System.Windows.Forms.Label();
            this.textBoxCodigoRastreio = new System.Windows.Forms.TextBox();
            this.LabelCodigoRastreio = new System.Windows.Forms.Label();
            this.LabelTransporte = new System.Windows.Forms.Label();
            this.textBoxTransporte = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(12, 166);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(480, 2);
            this.lblMiddleLineBottom.TabIndex = 13;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(13, 217);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(480, 2);
            this.lblBottomLine.TabIndex = 14;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(12, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(480, 2);
            this.lblTopLine.TabIndex = 10;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(490, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 209);
            this.lblRightLine.TabIndex = 11;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(12, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 209);
            this.lblLeftLine.TabIndex = 12;
            // 
            // F9Button
            // 
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.Location = new System.Drawing.Point(175, 176);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 8;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(256, 175);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(75, 31);
            this.F12Button.TabIndex = 9;
            this.F12Button.Text = "F12";
            this.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // textBoxURLRastreio
            // 
            this.textBoxURLRastreio.Font = new System.Drawing.Font("Arial", 14.25F, System.Drawing.FontStyle.Bold);
            this.textBoxURLRastreio.Location = new System.Drawing.Point(202, 129);
            this.textBoxURLRastreio.MaxLength = 255;
            this.textBoxURLRastreio.Name = "textBoxURLRastreio";
            this.textBoxURLRastreio.Size = new System.Drawing.Size(275, 29);
            this.textBoxURLRastreio.TabIndex = 7;
            // 
            // LabelURLRastreio
            // 
            this.LabelURLRastreio.AutoSize = true;
            this.LabelURLRastreio.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LabelURLRastreio.Location = new System.Drawing.Point(25, 135);
            this.LabelURLRastreio.Name = "LabelURLRastreio";
            this.LabelURLRastreio.Size = new System.Drawing.Size(111, 19);
            this.LabelURLRastreio.TabIndex = 6;
            this.LabelURLRastreio.Text = "URL Rastreio";
            // 
            // MaskedTextBoxDataHoraDespacho
            // 
            this.MaskedTextBoxDataHoraDespacho.Font = new System.Drawing.Font("Arial", 14.25F, System.Drawing.FontStyle.Bold);
            this.MaskedTextBoxDataHoraDespacho.Location = new System.Drawing.Point(202, 56);
            this.MaskedTextBoxDataHoraDespacho.Mask = "00/00/0000 90:00:00";
            this.MaskedTextBoxDataHoraDespacho.Name = "MaskedTextBoxDataHoraDespacho";
            this.MaskedTextBoxDataHoraDespacho.Size = new System.Drawing.Size(201, 29);
            this.MaskedTextBoxDataHoraDespacho.TabIndex = 3;
            // 
            // LabelDataHoraDespacho
            // 
            this.LabelDataHoraDespacho.AutoSize = true;
            this.LabelDataHoraDespacho.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LabelDataHoraDespacho.Location = new System.Drawing.Point(25, 62);
            this.LabelDataHoraDespacho.Name = "LabelDataHoraDespacho";
            this.LabelDataHoraDespacho.Size = new System.Drawing.Size(167, 19);
            this.LabelDataHoraDespacho.TabIndex = 2;
            this.LabelDataHoraDespacho.Text = "Data/Hora Despacho";
            // 
            // textBoxCodigoRastreio
            // 
            this.textBoxCodigoRastreio.Font = new System.Drawing.Font("Arial", 14.25F, System.Drawing.FontStyle.Bold);
            this.textBoxCodigoRastreio.Location = new System.Drawing.Point(202, 92);
            this.textBoxCodigoRastreio.MaxLength = 30;
            this.textBoxCodigoRastreio.Name = "textBoxCodigoRastreio";
            this.textBoxCodigoRastreio.Size = new System.Drawing.Size(217, 29);
            this.textBoxCodigoRastreio.TabIndex = 5;
            // 
            // LabelCodigoRastreio
            // 
            this.LabelCodigoRastreio.AutoSize = true;
            this.LabelCodigoRastreio.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LabelCodigoRastreio.Location = new System.Drawing.Point(25, 98);
            this.LabelCodigoRastreio.Name = "LabelCodigoRastreio";
            this.LabelCodigoRastreio.Size = new System.Drawing.Size(133, 19);
            this.LabelCodigoRastreio.TabIndex = 4;
            this.LabelCodigoRastreio.Text = "Código Rastreio";
            // 
            // LabelTransporte
            // 
            this.LabelTransporte.AutoSize = true;
            this.LabelTransporte.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LabelTransporte.Location = new System.Drawing.Point(25, 27);
            this.LabelTransporte.Name = "LabelTransporte";
            this.LabelTransporte.Size = new System.Drawing.Size(92, 19);
            this.LabelTransporte.TabIndex = 0;
            this.LabelTransporte.Text = "Transporte";
            // 
            // textBoxTransporte
            // 
            this.textBoxTransporte.Font = new System.Drawing.Font("Arial", 14.25F, System.Drawing.FontStyle.Bold);
            this.textBoxTransporte.Location = new System.Drawing.Point(202, 21);
            this.textBoxTransporte.MaxLength = 20;
            this.textBoxTransporte.Name = "textBoxTransporte";
            this.textBoxTransporte.Size = new System.Drawing.Size(217, 29);
            this.textBoxTransporte.TabIndex = 1;
            // 
            // FormDadosRastreio
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(507, 233);
            this.Controls.Add(this.textBoxTransporte);
            this.Controls.Add(this.textBoxURLRastreio);
            this.Controls.Add(this.LabelURLRastreio);
            this.Controls.Add(this.MaskedTextBoxDataHoraDespacho);
            this.Controls.Add(this.LabelDataHoraDespacho);
            this.Controls.Add(this.textBoxCodigoRastreio);
            this.Controls.Add(this.LabelCodigoRastreio);
            this.Controls.Add(this.LabelTransporte);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.F9Button);
            this.Name = "FormDadosRastreio";
            this.Text = "FormDadosRastreio";
            this.Load += new System.EventHandler(this.FormDadosRastreio_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormDadosRastreio_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
