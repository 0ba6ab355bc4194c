namespace clsControliD
{
    partial class FormDigitais
    {
        /// <summary>
        /// Variável de designer necessária.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Limpar os recursos que estão sendo usados.
        /// </summary>
        /// <param name="disposing">true se for necessário descartar os recursos gerenciados; caso contrário, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Código gerado pelo Windows Form Designer

        /// <summary>
        /// Método necessário para suporte ao Designer - não modifique 
        /// o conteúdo deste método com o editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDigitais));
            this.pictureBoxDigital = new System.Windows.Forms.PictureBox();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.labelDisplay = new System.Windows.Forms.Label();
            this.listBoxDedos = new clsControliD.GListBox();
            this.toolTipHelp = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDigital)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBoxDigital
            // 
            this.pictureBoxDigital.BackColor = System.Drawing.Color.White;
            this.pictureBoxDigital.Image = global::Digitalizador.Properties.Resources.Maos_02;
            this.pictureBoxDigital.InitialImage = null;
            this.pictureBoxDigital.Location = new System.Drawing.Point(238, 13);
            this.pictureBoxDigital.Name = "pictureBoxDigital";
            this.pictureBoxDigital.Size = new System.Drawing.Size(411, 238);
            this.pictureBoxDigital.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBoxDigital.TabIndex = 0;
            this.pictureBoxDigital.TabStop = false;
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Turquoise;
            this.imageList.Images.SetKeyName(0, "none.bmp");
            this.imageList.Images.SetKeyName(1, "icons8-double-tick-50.png");
            // 
            // labelDisplay
            // 
            this.labelDisplay.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.labelDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.labelDisplay.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDisplay.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(0)))), ((int)(((byte)(0)))));
            this.labelDisplay.Location = new System.Drawing.Point(238, 280);
            this.labelDisplay.Name = "labelDisplay";
            this.labelDisplay.Size = new System.Drawing.Size(414, 31);
            this.labelDisplay.TabIndex = 2;
            this.labelDisplay.Text = "[Mensagem]";
            // 
            // listBoxDedos
            // 
            this.listBoxDedos.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.listBoxDedos.Font = new System.Drawing.Font("Courier New", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listBoxDedos.FormattingEnabled = true;
            this.listBoxDedos.ImageList = this.imageList;
            this.listBoxDedos.ItemHeight = 14;
            this.listBoxDedos.Location = new System.Drawing.Point(14, 13);
            this.listBoxDedos.Name = "listBoxDedos";
            this.listBoxDedos.Size = new System.Drawing.Size(202, 298);
            this.listBoxDedos.TabIndex = 1;
            this.listBoxDedos.DoubleClick += new System.EventHandler(this.listBoxDedos_DoubleClick);
            this.listBoxDedos.KeyDown += new System.Windows.Forms.KeyEventHandler(this.listBoxDedos_KeyDown);
            // 
            // FormDigitais
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(667, 324);
            this.Controls.Add(this.labelDisplay);
            this.Controls.Add(this.listBoxDedos);
            this.Controls.Add(this.pictureBoxDigital);
            this.Font = new System.Drawing.Font("Courier New", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "FormDigitais";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Digitais";
            this.Load += new System.EventHandler(this.FormDigitais_Load);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxDigital)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.PictureBox pictureBoxDigital;
        private GListBox listBoxDedos;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.Label labelDisplay;
        private System.Windows.Forms.ToolTip toolTipHelp;
    }
}
