/*
 * Provides a test dialog opened by Balanca.Diagnostico. F12 sends the typed price and then reads
 * the weight, showing either the weight or Balanca._Mensagem. F9 closes the dialog. Each test
 * passes bOpenPort true, so every call opens and closes the port by itself. The price box is
 * hidden by the caller unless price sending is on, and the vendor classes skip sending in that
 * case anyway.
 */
using Auxiliares;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace clsBalanca
{
    public class formDiagnostico : Form
    {
        private IContainer components;
        internal Button F12Button;
        internal Button F9Button;
        internal Label DescricaoLabel;
        internal TextBox txtValor;
        internal Label lblValorProduto;
        internal Label lblMensagem;

        /// <summary>
        /// The button is disabled while the handler runs, so a key press routed here cannot start a
        /// second close, and it is re-enabled on every path.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F9Button.Enabled)
                {
                    F9Button.Enabled = false;
                    Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            if (!F9Button.Enabled)
            {
                F9Button.Enabled = true;
            }
        }
        /// <summary>
        /// Disabling the button blocks a second test while serial calls or a message box are still
        /// running. It is switched back on afterwards, even after an exception.
        /// </summary>
        private void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F12Button.Enabled)
                {
                    F12Button.Enabled = false;
                    // && means the weight is read only if the price step returned true. Each call
                    // opens and closes the port on its own.
                    if (Balanca.EnviarPreco(true, txtValor.Text) && Balanca.BuscarPeso(true))
                    {
                        MessageBox.Show("Peso: " + Publicas.objAUX.FormatDec(Balanca._Peso.ToString(), 3, true), "Balança");
                    }
                    else
                    {
                        // A failure with an empty message shows nothing, so only failures that set
                        // Balanca._Mensagem reach the user.
                        if (!string.IsNullOrEmpty(Balanca._Mensagem))
                        {
                            MessageBox.Show(Balanca._Mensagem, "Erro");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            if (!F12Button.Enabled)
            {
                F12Button.Enabled = true;
            }
        }
        private void txtValor_KeyPress(System.Object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            try
            {                
                FormatVal.Valor(ref e, ref txtValor, false, 2);
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro PrecoVendaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1);
            }
        }
        public formDiagnostico()
        {
            InitializeComponent();
        }
        private void formDiagnostico_Load(object sender, EventArgs e)
        {
            this.Text = "Diagnóstico";
            // KeyPreview makes F9 and F12 work even while txtValor has focus.
            KeyPreview = true;
            txtValor.TextAlign = HorizontalAlignment.Right;
            txtValor.Text = "0,00";
        }
        #region "Atalhos Teclado"
        private void formDiagnostico_KeyDown(object sender, KeyEventArgs e)
        {
            // Keys go to the same handlers as the buttons, so their Enabled checks also guard
            // keyboard use.
            switch (e.KeyCode)
            {
                case Keys.F9:
                    F9Button_Click(sender, e);
                    break;
                case Keys.F12:
                    F12Button_Click(sender, e);
                    break;
                default:
                    break;
            }
        }
        #endregion
        #region "Códigos de INICIALIZAÇÃO do Formulariosss ✩ ☆ ★ ✪"
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(formDiagnostico));
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.DescricaoLabel = new System.Windows.Forms.Label();
            this.txtValor = new System.Windows.Forms.TextBox();
            this.lblValorProduto = new System.Windows.Forms.Label();
            this.lblMensagem = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(150, 156);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(84, 33);
            this.F12Button.TabIndex = 5;
            this.F12Button.Text = "F12";
            this.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // F9Button
            // 
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.Location = new System.Drawing.Point(50, 156);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(84, 33);
            this.F9Button.TabIndex = 4;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // DescricaoLabel
            // 
            this.DescricaoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.DescricaoLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.DescricaoLabel.ForeColor = System.Drawing.Color.Blue;
            this.DescricaoLabel.Location = new System.Drawing.Point(12, 21);
            this.DescricaoLabel.Name = "DescricaoLabel";
            this.DescricaoLabel.Size = new System.Drawing.Size(260, 24);
            this.DescricaoLabel.TabIndex = 0;
            this.DescricaoLabel.Text = " ";
            this.DescricaoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // txtValor
            // 
            this.txtValor.Location = new System.Drawing.Point(92, 121);
            this.txtValor.Name = "txtValor";
            this.txtValor.Size = new System.Drawing.Size(100, 20);
            this.txtValor.TabIndex = 3;
            this.txtValor.Text = "0,00";
            this.txtValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.txtValor.KeyPress += new KeyPressEventHandler(txtValor_KeyPress);
            // 
            // lblValorProduto
            // 
            this.lblValorProduto.AutoSize = true;
            this.lblValorProduto.Location = new System.Drawing.Point(99, 98);
            this.lblValorProduto.Name = "lblValorProduto";
            this.lblValorProduto.Size = new System.Drawing.Size(86, 13);
            this.lblValorProduto.TabIndex = 2;
            this.lblValorProduto.Text = "Valor do Produto";
            // 
            // lblMensagem
            // 
            this.lblMensagem.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblMensagem.ForeColor = System.Drawing.Color.Red;
            this.lblMensagem.Location = new System.Drawing.Point(12, 52);
            this.lblMensagem.Name = "lblMensagem";
            this.lblMensagem.Size = new System.Drawing.Size(260, 41);
            this.lblMensagem.TabIndex = 1;
            this.lblMensagem.Text = "Coloque o Produto na Balança e Confirme";
            this.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // formDiagnostico
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(284, 205);
            this.Controls.Add(this.lblMensagem);
            this.Controls.Add(this.lblValorProduto);
            this.Controls.Add(this.txtValor);
            this.Controls.Add(this.DescricaoLabel);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.F9Button);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formDiagnostico";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "formDiagnostico";
            this.Load += new System.EventHandler(this.formDiagnostico_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.formDiagnostico_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
