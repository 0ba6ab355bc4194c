/*
 * Shows a borderless prompt while Balanca.BuscarPesoComTela holds the port open. On load the form
 * sends _sValor as the price. Enter reads the weight into Balanca._Peso and closes the form, and
 * Escape closes it without reading. Both serial calls pass bOpenPort false, so they rely on the
 * caller's open port. The form reports nothing itself, and results travel only through Balanca's
 * static fields.
 */
using Auxiliares;
using System;
using System.Drawing;
using System.Windows.Forms;

namespace clsBalanca
{
    public class formBuscarPeso : Form
    {
        public string _sValor = string.Empty;
        private System.ComponentModel.IContainer components;
        internal Label lblMensagem;

        private void Sair()
        {
            try
            {
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        private void Confirmar()
        {
            try
            {
                // The return value is not used; the caller reads Balanca._Peso after the dialog
                // closes, and errors stay in Balanca._Mensagem.
                Balanca.BuscarPeso(false);
                Sair();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro Confirmar", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        public formBuscarPeso()
        {
            InitializeComponent();
        }
        private void formBuscarPeso_Load(object sender, EventArgs e)
        {
            // KeyPreview lets the form's KeyDown handler see Enter and Escape.
            KeyPreview = true;
            Balanca.EnviarPreco(false, _sValor);
        }
        #region "Atalhos Teclado"
        private void formBuscarPeso_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Return:
                    Confirmar();
                    // SuppressKeyPress stops the key from also reaching the focused control.
                    e.SuppressKeyPress = true;
                    break;
                case Keys.Escape:
                    Sair();
                    e.SuppressKeyPress = true;
                    break;
            }
        }
        #endregion
        #region "Código do Formulário"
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
            this.lblMensagem = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblMensagem
            // 
            this.lblMensagem.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right));
            this.lblMensagem.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMensagem.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblMensagem.ForeColor = System.Drawing.Color.Red;
            this.lblMensagem.Location = new System.Drawing.Point(12, 8);
            this.lblMensagem.Name = "lblMensagem";
            this.lblMensagem.Size = new System.Drawing.Size(538, 45);
            this.lblMensagem.TabIndex = 1;
            this.lblMensagem.Text = "Coloque o Produto na Balança e Tecle ENTER ou ESC Para Sair";
            this.lblMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // formBuscarPeso
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(562, 60);
            this.Controls.Add(this.lblMensagem);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "formBuscarPeso";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Load += new System.EventHandler(this.formBuscarPeso_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.formBuscarPeso_KeyDown);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
