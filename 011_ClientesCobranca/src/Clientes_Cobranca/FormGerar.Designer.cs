namespace Clientes_Cobranca
{
    partial class FormGerar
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGerar));
            this.label1 = new System.Windows.Forms.Label();
            this.tb_cliente = new System.Windows.Forms.TextBox();
            this.rb_Emiss = new System.Windows.Forms.RadioButton();
            this.rb_Venc = new System.Windows.Forms.RadioButton();
            this.lbl_periodo = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.label2 = new System.Windows.Forms.Label();
            this.comboBoxBancoConta = new System.Windows.Forms.ComboBox();
            this.tEditDataAte = new ZenreRa.TEditData(this.components);
            this.tEditDataDe = new ZenreRa.TEditData(this.components);
            this.panel2 = new System.Windows.Forms.Panel();
            this.F4button = new System.Windows.Forms.Button();
            this.Unificarbutton = new System.Windows.Forms.Button();
            this.Boletobutton = new System.Windows.Forms.Button();
            this.bt_todos = new System.Windows.Forms.Button();
            this.bt_marcar = new System.Windows.Forms.Button();
            this.bt_Cancelar = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.F12Button = new System.Windows.Forms.Button();
            this.panel3 = new System.Windows.Forms.Panel();
            this.dtGrid = new System.Windows.Forms.DataGridView();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dtGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(13, 44);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(65, 20);
            this.label1.TabIndex = 2;
            this.label1.Text = "Cliente";
            // 
            // tb_cliente
            // 
            this.tb_cliente.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.tb_cliente.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tb_cliente.Location = new System.Drawing.Point(132, 41);
            this.tb_cliente.Name = "tb_cliente";
            this.tb_cliente.Size = new System.Drawing.Size(613, 26);
            this.tb_cliente.TabIndex = 3;
            // 
            // rb_Emiss
            // 
            this.rb_Emiss.AutoSize = true;
            this.rb_Emiss.Enabled = false;
            this.rb_Emiss.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rb_Emiss.Location = new System.Drawing.Point(224, 73);
            this.rb_Emiss.Name = "rb_Emiss";
            this.rb_Emiss.Size = new System.Drawing.Size(95, 24);
            this.rb_Emiss.TabIndex = 5;
            this.rb_Emiss.Text = "Emissão";
            this.rb_Emiss.UseVisualStyleBackColor = true;
            this.rb_Emiss.CheckedChanged += new System.EventHandler(this.rb_Venc_CheckedChanged);
            // 
            // rb_Venc
            // 
            this.rb_Venc.AutoSize = true;
            this.rb_Venc.Enabled = false;
            this.rb_Venc.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rb_Venc.Location = new System.Drawing.Point(431, 73);
            this.rb_Venc.Name = "rb_Venc";
            this.rb_Venc.Size = new System.Drawing.Size(122, 24);
            this.rb_Venc.TabIndex = 4;
            this.rb_Venc.Text = "Vencimento";
            this.rb_Venc.UseVisualStyleBackColor = true;
            this.rb_Venc.CheckedChanged += new System.EventHandler(this.rb_Venc_CheckedChanged);
            // 
            // lbl_periodo
            // 
            this.lbl_periodo.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lbl_periodo.ForeColor = System.Drawing.Color.Red;
            this.lbl_periodo.Location = new System.Drawing.Point(94, 106);
            this.lbl_periodo.Name = "lbl_periodo";
            this.lbl_periodo.Size = new System.Drawing.Size(148, 20);
            this.lbl_periodo.TabIndex = 6;
            this.lbl_periodo.Text = "Emissão";
            this.lbl_periodo.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.Location = new System.Drawing.Point(275, 106);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(32, 20);
            this.label3.TabIndex = 7;
            this.label3.Text = "De";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(464, 106);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(37, 20);
            this.label4.TabIndex = 9;
            this.label4.Text = "Até";
            // 
            // panel1
            // 
            this.panel1.Anchor = System.Windows.Forms.AnchorStyles.Top;
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.comboBoxBancoConta);
            this.panel1.Controls.Add(this.tEditDataAte);
            this.panel1.Controls.Add(this.tEditDataDe);
            this.panel1.Controls.Add(this.tb_cliente);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.lbl_periodo);
            this.panel1.Controls.Add(this.rb_Venc);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.rb_Emiss);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Location = new System.Drawing.Point(10, 8);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(765, 136);
            this.panel1.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(13, 9);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(113, 20);
            this.label2.TabIndex = 0;
            this.label2.Text = "Banco/Conta";
            // 
            // comboBoxBancoConta
            // 
            this.comboBoxBancoConta.Font = new System.Drawing.Font("Courier New", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.comboBoxBancoConta.FormattingEnabled = true;
            this.comboBoxBancoConta.Location = new System.Drawing.Point(132, 10);
            this.comboBoxBancoConta.Name = "comboBoxBancoConta";
            this.comboBoxBancoConta.Size = new System.Drawing.Size(613, 24);
            this.comboBoxBancoConta.TabIndex = 1;
            this.comboBoxBancoConta.KeyDown += new System.Windows.Forms.KeyEventHandler(this.comboBoxBancoConta_KeyDown);
            // 
            // tEditDataAte
            // 
            this.tEditDataAte.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tEditDataAte.InputType = default(ZenreRa.TEditData._ITipo);
            this.tEditDataAte.Location = new System.Drawing.Point(513, 103);
            this.tEditDataAte.MaxLength = 10;
            this.tEditDataAte.Name = "tEditDataAte";
            this.tEditDataAte.Size = new System.Drawing.Size(97, 26);
            this.tEditDataAte.TabIndex = 10;
            this.tEditDataAte.Text = "__/__/____";
            this.tEditDataAte.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tEditDataDe
            // 
            this.tEditDataDe.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tEditDataDe.InputType = default(ZenreRa.TEditData._ITipo);
            this.tEditDataDe.Location = new System.Drawing.Point(320, 103);
            this.tEditDataDe.MaxLength = 10;
            this.tEditDataDe.Name = "tEditDataDe";
            this.tEditDataDe.Size = new System.Drawing.Size(97, 26);
            this.tEditDataDe.TabIndex = 8;
            this.tEditDataDe.Text = "__/__/____";
            this.tEditDataDe.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // panel2
            // 
            this.panel2.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Controls.Add(this.F4button);
            this.panel2.Controls.Add(this.Unificarbutton);
            this.panel2.Controls.Add(this.Boletobutton);
            this.panel2.Controls.Add(this.bt_todos);
            this.panel2.Controls.Add(this.bt_marcar);
            this.panel2.Controls.Add(this.bt_Cancelar);
            this.panel2.Controls.Add(this.F9Button);
            this.panel2.Controls.Add(this.F12Button);
            this.panel2.Location = new System.Drawing.Point(9, 484);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(765, 73);
            this.panel2.TabIndex = 1;
            // 
            // F4button
            // 
            this.F4button.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F4button.Location = new System.Drawing.Point(204, 23);
            this.F4button.Name = "F4button";
            this.F4button.Size = new System.Drawing.Size(80, 30);
            this.F4button.TabIndex = 7;
            this.F4button.Text = "F4 - Dados";
            this.F4button.UseVisualStyleBackColor = true;
            this.F4button.Click += new System.EventHandler(this.F4button_Click);
            // 
            // Unificarbutton
            // 
            this.Unificarbutton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Unificarbutton.Location = new System.Drawing.Point(12, 22);
            this.Unificarbutton.Name = "Unificarbutton";
            this.Unificarbutton.Size = new System.Drawing.Size(95, 30);
            this.Unificarbutton.TabIndex = 6;
            this.Unificarbutton.Text = "F2 - Unificar";
            this.Unificarbutton.UseVisualStyleBackColor = true;
            this.Unificarbutton.Click += new System.EventHandler(this.Unificarbutton_Click);
            // 
            // Boletobutton
            // 
            this.Boletobutton.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Boletobutton.Location = new System.Drawing.Point(118, 22);
            this.Boletobutton.Name = "Boletobutton";
            this.Boletobutton.Size = new System.Drawing.Size(80, 30);
            this.Boletobutton.TabIndex = 5;
            this.Boletobutton.Text = "F3 - Boleto";
            this.Boletobutton.UseVisualStyleBackColor = true;
            this.Boletobutton.Click += new System.EventHandler(this.Boletobutton_Click);
            // 
            // bt_todos
            // 
            this.bt_todos.Enabled = false;
            this.bt_todos.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bt_todos.Image = ((System.Drawing.Image)(resources.GetObject("bt_todos.Image")));
            this.bt_todos.Location = new System.Drawing.Point(381, 23);
            this.bt_todos.Name = "bt_todos";
            this.bt_todos.Size = new System.Drawing.Size(80, 30);
            this.bt_todos.TabIndex = 1;
            this.bt_todos.Text = "F6";
            this.bt_todos.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_todos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_todos.UseVisualStyleBackColor = true;
            this.bt_todos.Click += new System.EventHandler(this.bt_todos_Click);
            // 
            // bt_marcar
            // 
            this.bt_marcar.Enabled = false;
            this.bt_marcar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bt_marcar.Image = ((System.Drawing.Image)(resources.GetObject("bt_marcar.Image")));
            this.bt_marcar.Location = new System.Drawing.Point(290, 22);
            this.bt_marcar.Name = "bt_marcar";
            this.bt_marcar.Size = new System.Drawing.Size(80, 30);
            this.bt_marcar.TabIndex = 0;
            this.bt_marcar.Text = "F5";
            this.bt_marcar.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_marcar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_marcar.UseVisualStyleBackColor = true;
            this.bt_marcar.Click += new System.EventHandler(this.bt_marcar_Click);
            // 
            // bt_Cancelar
            // 
            this.bt_Cancelar.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.bt_Cancelar.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.bt_Cancelar.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.bt_Cancelar.Enabled = false;
            this.bt_Cancelar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bt_Cancelar.Image = ((System.Drawing.Image)(resources.GetObject("bt_Cancelar.Image")));
            this.bt_Cancelar.Location = new System.Drawing.Point(474, 23);
            this.bt_Cancelar.Margin = new System.Windows.Forms.Padding(2, 4, 2, 4);
            this.bt_Cancelar.Name = "bt_Cancelar";
            this.bt_Cancelar.Size = new System.Drawing.Size(80, 30);
            this.bt_Cancelar.TabIndex = 2;
            this.bt_Cancelar.Text = "F8";
            this.bt_Cancelar.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_Cancelar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_Cancelar.UseVisualStyleBackColor = true;
            this.bt_Cancelar.Click += new System.EventHandler(this.bt_Cancelar_Click);
            // 
            // F9Button
            // 
            this.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.Location = new System.Drawing.Point(565, 23);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(80, 30);
            this.F9Button.TabIndex = 3;
            this.F9Button.Text = "F9";
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // F12Button
            // 
            this.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.F12Button.Enabled = false;
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.Location = new System.Drawing.Point(654, 23);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(95, 30);
            this.F12Button.TabIndex = 4;
            this.F12Button.Text = "F12 - Remessa";
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // panel3
            // 
            this.panel3.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel3.Controls.Add(this.dtGrid);
            this.panel3.Location = new System.Drawing.Point(10, 150);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(765, 328);
            this.panel3.TabIndex = 5;
            // 
            // dtGrid
            // 
            this.dtGrid.AllowUserToAddRows = false;
            this.dtGrid.AllowUserToDeleteRows = false;
            this.dtGrid.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dtGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dtGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dtGrid.Enabled = false;
            this.dtGrid.Location = new System.Drawing.Point(0, 0);
            this.dtGrid.Name = "dtGrid";
            this.dtGrid.ReadOnly = true;
            this.dtGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dtGrid.ShowCellErrors = false;
            this.dtGrid.ShowCellToolTips = false;
            this.dtGrid.ShowEditingIcon = false;
            this.dtGrid.ShowRowErrors = false;
            this.dtGrid.Size = new System.Drawing.Size(763, 326);
            this.dtGrid.TabIndex = 0;
            // 
            // FormGerar
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 562);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.KeyPreview = true;
            this.MinimizeBox = false;
            this.Name = "FormGerar";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Gerar ";
            this.Load += new System.EventHandler(this.FormGerar_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormGerar_KeyDown);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.FormGerar_KeyUp);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dtGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tb_cliente;
        private System.Windows.Forms.RadioButton rb_Emiss;
        private System.Windows.Forms.RadioButton rb_Venc;
        private System.Windows.Forms.Label lbl_periodo;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.DataGridView dtGrid;
        private System.Windows.Forms.Button bt_todos;
        private System.Windows.Forms.Button bt_marcar;
        public System.Windows.Forms.Button bt_Cancelar;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.Button F12Button;
        private ZenreRa.TEditData tEditDataAte;
        private ZenreRa.TEditData tEditDataDe;
        private System.Windows.Forms.ComboBox comboBoxBancoConta;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button Boletobutton;
        private System.Windows.Forms.Button Unificarbutton;
        private System.Windows.Forms.Button F4button;
    }
}
