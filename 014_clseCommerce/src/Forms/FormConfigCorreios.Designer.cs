namespace clseCommerce.Forms
{
    partial class FormConfigCorreios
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Método necessário para suporte ao Designer - não modifique 
        /// o conteúdo deste método com o editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormConfigCorreios));
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.TextBox007 = new System.Windows.Forms.TextBox();
            this.Label007 = new System.Windows.Forms.Label();
            this.TextBox006 = new System.Windows.Forms.TextBox();
            this.Label006 = new System.Windows.Forms.Label();
            this.TextBox002 = new System.Windows.Forms.TextBox();
            this.Label002 = new System.Windows.Forms.Label();
            this.TextBox001 = new System.Windows.Forms.TextBox();
            this.Label001 = new System.Windows.Forms.Label();
            this.TextBox005 = new System.Windows.Forms.TextBox();
            this.Label005 = new System.Windows.Forms.Label();
            this.TextBox004 = new System.Windows.Forms.TextBox();
            this.TextBox003 = new System.Windows.Forms.TextBox();
            this.Label004 = new System.Windows.Forms.Label();
            this.Label003 = new System.Windows.Forms.Label();
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.llbl001 = new System.Windows.Forms.LinkLabel();
            this.SuspendLayout();
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(13, 247);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(443, 2);
            this.lblMiddleLineBottom.TabIndex = 20;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(14, 298);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(443, 2);
            this.lblBottomLine.TabIndex = 21;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(13, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(443, 2);
            this.lblTopLine.TabIndex = 18;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(455, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 288);
            this.lblRightLine.TabIndex = 19;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(13, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 289);
            this.lblLeftLine.TabIndex = 17;
            // 
            // TextBox007
            // 
            this.TextBox007.Location = new System.Drawing.Point(228, 186);
            this.TextBox007.MaxLength = 200;
            this.TextBox007.Name = "TextBox007";
            this.TextBox007.Size = new System.Drawing.Size(217, 20);
            this.TextBox007.TabIndex = 13;
            // 
            // Label007
            // 
            this.Label007.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label007.Location = new System.Drawing.Point(26, 187);
            this.Label007.Name = "Label007";
            this.Label007.Size = new System.Drawing.Size(192, 17);
            this.Label007.TabIndex = 12;
            this.Label007.Text = "Trace - Log";
            this.Label007.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox006
            // 
            this.TextBox006.Location = new System.Drawing.Point(228, 158);
            this.TextBox006.MaxLength = 200;
            this.TextBox006.Name = "TextBox006";
            this.TextBox006.Size = new System.Drawing.Size(217, 20);
            this.TextBox006.TabIndex = 11;
            // 
            // Label006
            // 
            this.Label006.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label006.Location = new System.Drawing.Point(26, 159);
            this.Label006.Name = "Label006";
            this.Label006.Size = new System.Drawing.Size(192, 17);
            this.Label006.TabIndex = 10;
            this.Label006.Text = "Trace - Log";
            this.Label006.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox002
            // 
            this.TextBox002.Location = new System.Drawing.Point(228, 50);
            this.TextBox002.MaxLength = 200;
            this.TextBox002.Name = "TextBox002";
            this.TextBox002.Size = new System.Drawing.Size(217, 20);
            this.TextBox002.TabIndex = 3;
            // 
            // Label002
            // 
            this.Label002.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label002.Location = new System.Drawing.Point(26, 51);
            this.Label002.Name = "Label002";
            this.Label002.Size = new System.Drawing.Size(192, 17);
            this.Label002.TabIndex = 2;
            this.Label002.Text = "Arquivo Operadora";
            this.Label002.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox001
            // 
            this.TextBox001.Location = new System.Drawing.Point(228, 23);
            this.TextBox001.MaxLength = 200;
            this.TextBox001.Name = "TextBox001";
            this.TextBox001.Size = new System.Drawing.Size(217, 20);
            this.TextBox001.TabIndex = 1;
            // 
            // Label001
            // 
            this.Label001.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label001.Location = new System.Drawing.Point(26, 24);
            this.Label001.Name = "Label001";
            this.Label001.Size = new System.Drawing.Size(192, 17);
            this.Label001.TabIndex = 0;
            this.Label001.Text = "Caminho da Instalação";
            this.Label001.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox005
            // 
            this.TextBox005.Location = new System.Drawing.Point(228, 131);
            this.TextBox005.MaxLength = 200;
            this.TextBox005.Name = "TextBox005";
            this.TextBox005.Size = new System.Drawing.Size(217, 20);
            this.TextBox005.TabIndex = 9;
            // 
            // Label005
            // 
            this.Label005.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label005.Location = new System.Drawing.Point(26, 132);
            this.Label005.Name = "Label005";
            this.Label005.Size = new System.Drawing.Size(192, 17);
            this.Label005.TabIndex = 8;
            this.Label005.Text = "Trace - Log";
            this.Label005.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox004
            // 
            this.TextBox004.Location = new System.Drawing.Point(228, 104);
            this.TextBox004.MaxLength = 200;
            this.TextBox004.Name = "TextBox004";
            this.TextBox004.Size = new System.Drawing.Size(217, 20);
            this.TextBox004.TabIndex = 7;
            // 
            // TextBox003
            // 
            this.TextBox003.Location = new System.Drawing.Point(228, 77);
            this.TextBox003.MaxLength = 200;
            this.TextBox003.Name = "TextBox003";
            this.TextBox003.Size = new System.Drawing.Size(217, 20);
            this.TextBox003.TabIndex = 5;
            // 
            // Label004
            // 
            this.Label004.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label004.Location = new System.Drawing.Point(26, 105);
            this.Label004.Name = "Label004";
            this.Label004.Size = new System.Drawing.Size(192, 17);
            this.Label004.TabIndex = 6;
            this.Label004.Text = "Resposta";
            this.Label004.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Label003
            // 
            this.Label003.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label003.Location = new System.Drawing.Point(26, 78);
            this.Label003.Name = "Label003";
            this.Label003.Size = new System.Drawing.Size(192, 17);
            this.Label003.TabIndex = 4;
            this.Label003.Text = "Envio";
            this.Label003.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(244, 258);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(75, 31);
            this.F12Button.TabIndex = 16;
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
            this.F9Button.Location = new System.Drawing.Point(152, 258);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 15;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // llbl001
            // 
            // Sized to its text: Mono draws no link in a box lower than its font or aligned to the right, and takes no click on it.
            this.llbl001.AutoSize = true;
            this.llbl001.Location = new System.Drawing.Point(228, 223);
            this.llbl001.Name = "llbl001";
            this.llbl001.Size = new System.Drawing.Size(217, 13);
            this.llbl001.TabIndex = 14;
            this.llbl001.TabStop = true;
            this.llbl001.Text = "[llbl001]";
            this.llbl001.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.llbl001.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llbl001_LinkClicked);
            // 
            // FormConfigCorreios
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(470, 310);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.llbl001);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.TextBox007);
            this.Controls.Add(this.Label007);
            this.Controls.Add(this.TextBox006);
            this.Controls.Add(this.Label006);
            this.Controls.Add(this.TextBox002);
            this.Controls.Add(this.Label002);
            this.Controls.Add(this.TextBox001);
            this.Controls.Add(this.Label001);
            this.Controls.Add(this.TextBox005);
            this.Controls.Add(this.Label005);
            this.Controls.Add(this.TextBox004);
            this.Controls.Add(this.TextBox003);
            this.Controls.Add(this.Label004);
            this.Controls.Add(this.Label003);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.F9Button);
            this.Name = "FormConfigCorreios";
            this.Text = "FormConfigCorreios";
            this.Activated += new System.EventHandler(this.FormConfigCorreios_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormConfigCorreios_FormClosing);
            this.Load += new System.EventHandler(this.FormConfigCorreios_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormConfigCorreios_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.Label lblMiddleLineBottom;
        internal System.Windows.Forms.Label lblBottomLine;
        internal System.Windows.Forms.Label lblTopLine;
        internal System.Windows.Forms.Label lblRightLine;
        internal System.Windows.Forms.Label lblLeftLine;
        internal System.Windows.Forms.TextBox TextBox007;
        internal System.Windows.Forms.Label Label007;
        internal System.Windows.Forms.TextBox TextBox006;
        internal System.Windows.Forms.Label Label006;
        internal System.Windows.Forms.TextBox TextBox002;
        internal System.Windows.Forms.Label Label002;
        internal System.Windows.Forms.TextBox TextBox001;
        internal System.Windows.Forms.Label Label001;
        internal System.Windows.Forms.TextBox TextBox005;
        internal System.Windows.Forms.Label Label005;
        internal System.Windows.Forms.TextBox TextBox004;
        internal System.Windows.Forms.TextBox TextBox003;
        internal System.Windows.Forms.Label Label004;
        internal System.Windows.Forms.Label Label003;
        internal System.Windows.Forms.Button F12Button;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.LinkLabel llbl001;
    }
}
