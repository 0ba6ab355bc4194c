namespace clseCommerce.Forms
{
    partial class FormGerarEtiquetas
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGerarEtiquetas));
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.F9Button = new System.Windows.Forms.Button();
            this.buttonEtiqueta = new System.Windows.Forms.Button();
            this.ButtonImprimirEtiqueta = new System.Windows.Forms.Button();
            this.buttonFecharPLP = new System.Windows.Forms.Button();
            this.listViewPedidos = new System.Windows.Forms.ListView();
            this.buttonImprimirPLP = new System.Windows.Forms.Button();
            this.dateTimePickerDe = new System.Windows.Forms.DateTimePicker();
            this.dateTimePickerAte = new System.Windows.Forms.DateTimePicker();
            this.labelDe = new System.Windows.Forms.Label();
            this.labelAte = new System.Windows.Forms.Label();
            this.checkBoxEtiquetas = new System.Windows.Forms.CheckBox();
            this.checkBoxPLPs = new System.Windows.Forms.CheckBox();
            this.buttonFiltrar = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(13, 296);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(759, 2);
            this.lblMiddleLineBottom.TabIndex = 10;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(14, 347);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(759, 2);
            this.lblBottomLine.TabIndex = 17;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(13, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(759, 2);
            this.lblTopLine.TabIndex = 9;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(772, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 337);
            this.lblRightLine.TabIndex = 9;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(13, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 338);
            this.lblLeftLine.TabIndex = 0;
            // 
            // F9Button
            // 
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.Location = new System.Drawing.Point(689, 307);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 15;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // buttonEtiqueta
            // 
            this.buttonEtiqueta.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttonEtiqueta.Image = ((System.Drawing.Image)(resources.GetObject("buttonEtiqueta.Image")));
            this.buttonEtiqueta.Location = new System.Drawing.Point(21, 306);
            this.buttonEtiqueta.Name = "buttonEtiqueta";
            this.buttonEtiqueta.Size = new System.Drawing.Size(97, 33);
            this.buttonEtiqueta.TabIndex = 11;
            this.buttonEtiqueta.Text = "Etiqueta";
            this.buttonEtiqueta.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.buttonEtiqueta.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.buttonEtiqueta.UseVisualStyleBackColor = true;
            this.buttonEtiqueta.Click += new System.EventHandler(this.buttonEtiqueta_Click);
            // 
            // ButtonImprimirEtiqueta
            // 
            this.ButtonImprimirEtiqueta.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.ButtonImprimirEtiqueta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.ButtonImprimirEtiqueta.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.ButtonImprimirEtiqueta.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold);
            this.ButtonImprimirEtiqueta.Image = ((System.Drawing.Image)(resources.GetObject("ButtonImprimirEtiqueta.Image")));
            this.ButtonImprimirEtiqueta.Location = new System.Drawing.Point(123, 305);
            this.ButtonImprimirEtiqueta.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.ButtonImprimirEtiqueta.Name = "ButtonImprimirEtiqueta";
            this.ButtonImprimirEtiqueta.Size = new System.Drawing.Size(140, 33);
            this.ButtonImprimirEtiqueta.TabIndex = 12;
            this.ButtonImprimirEtiqueta.Text = "Imprimir Etiqueta";
            this.ButtonImprimirEtiqueta.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ButtonImprimirEtiqueta.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.ButtonImprimirEtiqueta.UseVisualStyleBackColor = true;
            this.ButtonImprimirEtiqueta.Click += new System.EventHandler(this.ButtonImprimir_Click);
            // 
            // buttonFecharPLP
            // 
            this.buttonFecharPLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.buttonFecharPLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonFecharPLP.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.buttonFecharPLP.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold);
            this.buttonFecharPLP.Image = ((System.Drawing.Image)(resources.GetObject("buttonFecharPLP.Image")));
            this.buttonFecharPLP.Location = new System.Drawing.Point(287, 305);
            this.buttonFecharPLP.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.buttonFecharPLP.Name = "buttonFecharPLP";
            this.buttonFecharPLP.Size = new System.Drawing.Size(97, 33);
            this.buttonFecharPLP.TabIndex = 13;
            this.buttonFecharPLP.Text = "PLP";
            this.buttonFecharPLP.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.buttonFecharPLP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.buttonFecharPLP.UseVisualStyleBackColor = true;
            this.buttonFecharPLP.Click += new System.EventHandler(this.buttonFecharPLP_Click);
            // 
            // listViewPedidos
            // 
            this.listViewPedidos.Location = new System.Drawing.Point(21, 48);
            this.listViewPedidos.Name = "listViewPedidos";
            this.listViewPedidos.Size = new System.Drawing.Size(743, 239);
            this.listViewPedidos.TabIndex = 8;
            this.listViewPedidos.UseCompatibleStateImageBehavior = false;
            // 
            // buttonImprimirPLP
            // 
            this.buttonImprimirPLP.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.buttonImprimirPLP.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.buttonImprimirPLP.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.buttonImprimirPLP.Font = new System.Drawing.Font("Arial", 8F, System.Drawing.FontStyle.Bold);
            this.buttonImprimirPLP.Image = ((System.Drawing.Image)(resources.GetObject("buttonImprimirPLP.Image")));
            this.buttonImprimirPLP.Location = new System.Drawing.Point(388, 305);
            this.buttonImprimirPLP.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.buttonImprimirPLP.Name = "buttonImprimirPLP";
            this.buttonImprimirPLP.Size = new System.Drawing.Size(140, 33);
            this.buttonImprimirPLP.TabIndex = 14;
            this.buttonImprimirPLP.Text = "Imprimir PLP";
            this.buttonImprimirPLP.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.buttonImprimirPLP.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.buttonImprimirPLP.UseVisualStyleBackColor = true;
            this.buttonImprimirPLP.Click += new System.EventHandler(this.buttonImprimirPLP_Click);
            // 
            // dateTimePickerDe
            // 
            this.dateTimePickerDe.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerDe.Location = new System.Drawing.Point(44, 17);
            this.dateTimePickerDe.Name = "dateTimePickerDe";
            this.dateTimePickerDe.Size = new System.Drawing.Size(99, 20);
            this.dateTimePickerDe.TabIndex = 2;
            this.dateTimePickerDe.ValueChanged += new System.EventHandler(this.dateTimePickerDe_ValueChanged);
            // 
            // dateTimePickerAte
            // 
            this.dateTimePickerAte.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dateTimePickerAte.Location = new System.Drawing.Point(176, 17);
            this.dateTimePickerAte.Name = "dateTimePickerAte";
            this.dateTimePickerAte.Size = new System.Drawing.Size(96, 20);
            this.dateTimePickerAte.TabIndex = 4;
            this.dateTimePickerAte.ValueChanged += new System.EventHandler(this.dateTimePickerDe_ValueChanged);
            // 
            // labelDe
            // 
            this.labelDe.AutoSize = true;
            this.labelDe.Location = new System.Drawing.Point(21, 20);
            this.labelDe.Name = "labelDe";
            this.labelDe.Size = new System.Drawing.Size(21, 13);
            this.labelDe.TabIndex = 1;
            this.labelDe.Text = "De";
            // 
            // labelAte
            // 
            this.labelAte.AutoSize = true;
            this.labelAte.Location = new System.Drawing.Point(149, 20);
            this.labelAte.Name = "labelAte";
            this.labelAte.Size = new System.Drawing.Size(23, 13);
            this.labelAte.TabIndex = 3;
            this.labelAte.Text = "Até";
            // 
            // checkBoxEtiquetas
            // 
            this.checkBoxEtiquetas.AutoSize = true;
            this.checkBoxEtiquetas.Location = new System.Drawing.Point(287, 19);
            this.checkBoxEtiquetas.Name = "checkBoxEtiquetas";
            this.checkBoxEtiquetas.Size = new System.Drawing.Size(70, 17);
            this.checkBoxEtiquetas.TabIndex = 5;
            this.checkBoxEtiquetas.Text = "Etiquetas";
            this.checkBoxEtiquetas.UseVisualStyleBackColor = true;
            // 
            // checkBoxPLPs
            // 
            this.checkBoxPLPs.AutoSize = true;
            this.checkBoxPLPs.Location = new System.Drawing.Point(363, 19);
            this.checkBoxPLPs.Name = "checkBoxPLPs";
            this.checkBoxPLPs.Size = new System.Drawing.Size(51, 17);
            this.checkBoxPLPs.TabIndex = 6;
            this.checkBoxPLPs.Text = "PLPs";
            this.checkBoxPLPs.UseVisualStyleBackColor = true;
            // 
            // buttonFiltrar
            // 
            this.buttonFiltrar.Location = new System.Drawing.Point(443, 15);
            this.buttonFiltrar.Name = "buttonFiltrar";
            this.buttonFiltrar.Size = new System.Drawing.Size(75, 23);
            this.buttonFiltrar.TabIndex = 7;
            this.buttonFiltrar.Text = "Filtrar";
            this.buttonFiltrar.UseVisualStyleBackColor = true;
            this.buttonFiltrar.Click += new System.EventHandler(this.buttonFiltrar_Click);
            // 
            // FormGerarEtiquetas
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(786, 360);
            this.Controls.Add(this.buttonFiltrar);
            this.Controls.Add(this.checkBoxPLPs);
            this.Controls.Add(this.checkBoxEtiquetas);
            this.Controls.Add(this.labelAte);
            this.Controls.Add(this.labelDe);
            this.Controls.Add(this.dateTimePickerAte);
            this.Controls.Add(this.dateTimePickerDe);
            this.Controls.Add(this.buttonImprimirPLP);
            this.Controls.Add(this.listViewPedidos);
            this.Controls.Add(this.buttonFecharPLP);
            this.Controls.Add(this.ButtonImprimirEtiqueta);
            this.Controls.Add(this.buttonEtiqueta);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.F9Button);
            this.Name = "FormGerarEtiquetas";
            this.Text = "FormGerarEtiquetas";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormGerarEtiquetas_FormClosing);
            this.Load += new System.EventHandler(this.FormGerarEtiquetas_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormGerarEtiquetas_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        internal System.Windows.Forms.Label lblMiddleLineBottom;
        internal System.Windows.Forms.Label lblBottomLine;
        internal System.Windows.Forms.Label lblTopLine;
        internal System.Windows.Forms.Label lblRightLine;
        internal System.Windows.Forms.Label lblLeftLine;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.Button buttonEtiqueta;
        public System.Windows.Forms.Button ButtonImprimirEtiqueta;
        public System.Windows.Forms.Button buttonFecharPLP;
        private System.Windows.Forms.ListView listViewPedidos;
        public System.Windows.Forms.Button buttonImprimirPLP;
        private System.Windows.Forms.DateTimePicker dateTimePickerDe;
        private System.Windows.Forms.DateTimePicker dateTimePickerAte;
        private System.Windows.Forms.Label labelDe;
        private System.Windows.Forms.Label labelAte;
        private System.Windows.Forms.CheckBox checkBoxEtiquetas;
        private System.Windows.Forms.CheckBox checkBoxPLPs;
        private System.Windows.Forms.Button buttonFiltrar;
    }
}
