namespace Clientes_Cobranca
{
    partial class FormBanco
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBanco));
            this.label2 = new System.Windows.Forms.Label();
            this.BancocomboBox = new System.Windows.Forms.ComboBox();
            this.F9Button = new System.Windows.Forms.Button();
            this.F12Button = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(10, 22);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(60, 20);
            this.label2.TabIndex = 2;
            this.label2.Text = "Banco";
            // 
            // BancocomboBox
            // 
            this.BancocomboBox.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.BancocomboBox.FormattingEnabled = true;
            this.BancocomboBox.Location = new System.Drawing.Point(76, 23);
            this.BancocomboBox.Name = "BancocomboBox";
            this.BancocomboBox.Size = new System.Drawing.Size(395, 27);
            this.BancocomboBox.TabIndex = 3;
            this.BancocomboBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.BancocomboBox_KeyDown);
            // 
            // F9Button
            // 
            this.F9Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.Location = new System.Drawing.Point(168, 68);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(71, 30);
            this.F9Button.TabIndex = 5;
            this.F9Button.Text = "F9";
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // F12Button
            // 
            this.F12Button.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom)));
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.Location = new System.Drawing.Point(245, 68);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(71, 30);
            this.F12Button.TabIndex = 6;
            this.F12Button.Text = "F12";
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // FormBanco
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(10F, 19F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(483, 110);
            this.Controls.Add(this.F9Button);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.BancocomboBox);
            this.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(5, 4, 5, 4);
            this.MaximizeBox = false;
            this.Name = "FormBanco";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Seleciona Banco";
            this.Load += new System.EventHandler(this.FormBanco_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormBanco_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox BancocomboBox;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.Button F12Button;


    }
}
