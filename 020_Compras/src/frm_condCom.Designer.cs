namespace Compras
{
    partial class frm_condCom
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
            this.lblFornecedor = new System.Windows.Forms.Label();
            this.cmbFornecedor = new System.Windows.Forms.ComboBox();
            this.dgvCondicoes = new System.Windows.Forms.DataGridView();
            this.lblFabricante = new System.Windows.Forms.Label();
            this.cmbFabricante = new System.Windows.Forms.ComboBox();
            this.lblLinha = new System.Windows.Forms.Label();
            this.cmbLinha = new System.Windows.Forms.ComboBox();
            this.lblAtributo = new System.Windows.Forms.Label();
            this.cmbAtributo = new System.Windows.Forms.ComboBox();
            this.lblDesconto = new System.Windows.Forms.Label();
            this.txtDesconto = new System.Windows.Forms.TextBox();
            this.btnIncluir = new System.Windows.Forms.Button();
            this.btnAlterar = new System.Windows.Forms.Button();
            this.btnExcluir = new System.Windows.Forms.Button();
            this.btnSair = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dgvCondicoes)).BeginInit();
            this.SuspendLayout();
            // 
            // lblFornecedor
            // 
            this.lblFornecedor.AutoSize = true;
            this.lblFornecedor.Location = new System.Drawing.Point(12, 15);
            this.lblFornecedor.Name = "lblFornecedor";
            this.lblFornecedor.Text = "Fornecedor";
            // 
            // cmbFornecedor
            // 
            this.cmbFornecedor.Location = new System.Drawing.Point(90, 12);
            this.cmbFornecedor.Name = "cmbFornecedor";
            this.cmbFornecedor.Size = new System.Drawing.Size(330, 21);
            this.cmbFornecedor.TabIndex = 0;
            this.cmbFornecedor.SelectedIndexChanged += new System.EventHandler(this.cmbFornecedor_SelectedIndexChanged);
            this.cmbFornecedor.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbBusca_KeyDown);
            // 
            // dgvCondicoes
            // 
            this.dgvCondicoes.AllowUserToAddRows = false;
            this.dgvCondicoes.AllowUserToDeleteRows = false;
            this.dgvCondicoes.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvCondicoes.Location = new System.Drawing.Point(12, 42);
            this.dgvCondicoes.Name = "dgvCondicoes";
            this.dgvCondicoes.ReadOnly = true;
            this.dgvCondicoes.RowHeadersVisible = false;
            this.dgvCondicoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvCondicoes.Size = new System.Drawing.Size(660, 250);
            this.dgvCondicoes.TabIndex = 1;
            this.dgvCondicoes.SelectionChanged += new System.EventHandler(this.dgvCondicoes_SelectionChanged);
            // 
            // lblFabricante
            // 
            this.lblFabricante.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblFabricante.AutoSize = true;
            this.lblFabricante.Location = new System.Drawing.Point(12, 303);
            this.lblFabricante.Name = "lblFabricante";
            this.lblFabricante.Text = "Fabricante";
            // 
            // cmbFabricante
            // 
            this.cmbFabricante.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmbFabricante.Location = new System.Drawing.Point(90, 300);
            this.cmbFabricante.Name = "cmbFabricante";
            this.cmbFabricante.Size = new System.Drawing.Size(230, 21);
            this.cmbFabricante.TabIndex = 2;
            this.cmbFabricante.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbBusca_KeyDown);
            // 
            // lblLinha
            // 
            this.lblLinha.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblLinha.AutoSize = true;
            this.lblLinha.Location = new System.Drawing.Point(340, 303);
            this.lblLinha.Name = "lblLinha";
            this.lblLinha.Text = "Linha";
            // 
            // cmbLinha
            // 
            this.cmbLinha.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmbLinha.Location = new System.Drawing.Point(410, 300);
            this.cmbLinha.Name = "cmbLinha";
            this.cmbLinha.Size = new System.Drawing.Size(262, 21);
            this.cmbLinha.TabIndex = 3;
            this.cmbLinha.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbBusca_KeyDown);
            // 
            // lblAtributo
            // 
            this.lblAtributo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblAtributo.AutoSize = true;
            this.lblAtributo.Location = new System.Drawing.Point(12, 333);
            this.lblAtributo.Name = "lblAtributo";
            this.lblAtributo.Text = "Atributo";
            // 
            // cmbAtributo
            // 
            this.cmbAtributo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cmbAtributo.Location = new System.Drawing.Point(90, 330);
            this.cmbAtributo.Name = "cmbAtributo";
            this.cmbAtributo.Size = new System.Drawing.Size(230, 21);
            this.cmbAtributo.TabIndex = 4;
            this.cmbAtributo.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmbBusca_KeyDown);
            // 
            // lblDesconto
            // 
            this.lblDesconto.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblDesconto.AutoSize = true;
            this.lblDesconto.Location = new System.Drawing.Point(340, 333);
            this.lblDesconto.Name = "lblDesconto";
            this.lblDesconto.Text = "Desconto %";
            // 
            // txtDesconto
            // 
            this.txtDesconto.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.txtDesconto.Location = new System.Drawing.Point(410, 330);
            this.txtDesconto.Name = "txtDesconto";
            this.txtDesconto.Size = new System.Drawing.Size(80, 20);
            this.txtDesconto.TabIndex = 5;
            this.txtDesconto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // btnIncluir
            // 
            this.btnIncluir.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnIncluir.Location = new System.Drawing.Point(336, 365);
            this.btnIncluir.Name = "btnIncluir";
            this.btnIncluir.Size = new System.Drawing.Size(80, 28);
            this.btnIncluir.TabIndex = 6;
            this.btnIncluir.Text = "Incluir";
            this.btnIncluir.Click += new System.EventHandler(this.btnIncluir_Click);
            // 
            // btnAlterar
            // 
            this.btnAlterar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAlterar.Location = new System.Drawing.Point(422, 365);
            this.btnAlterar.Name = "btnAlterar";
            this.btnAlterar.Size = new System.Drawing.Size(80, 28);
            this.btnAlterar.TabIndex = 7;
            this.btnAlterar.Text = "Alterar";
            this.btnAlterar.Click += new System.EventHandler(this.btnAlterar_Click);
            // 
            // btnExcluir
            // 
            this.btnExcluir.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnExcluir.Location = new System.Drawing.Point(508, 365);
            this.btnExcluir.Name = "btnExcluir";
            this.btnExcluir.Size = new System.Drawing.Size(80, 28);
            this.btnExcluir.TabIndex = 8;
            this.btnExcluir.Text = "Excluir";
            this.btnExcluir.Click += new System.EventHandler(this.btnExcluir_Click);
            // 
            // btnSair
            // 
            this.btnSair.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSair.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnSair.Location = new System.Drawing.Point(594, 365);
            this.btnSair.Name = "btnSair";
            this.btnSair.Size = new System.Drawing.Size(80, 28);
            this.btnSair.TabIndex = 9;
            this.btnSair.Text = "Sair";
            // 
            // frm_condCom
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnSair;
            this.ClientSize = new System.Drawing.Size(684, 405);
            this.Controls.Add(this.lblFornecedor);
            this.Controls.Add(this.cmbFornecedor);
            this.Controls.Add(this.dgvCondicoes);
            this.Controls.Add(this.lblFabricante);
            this.Controls.Add(this.cmbFabricante);
            this.Controls.Add(this.lblLinha);
            this.Controls.Add(this.cmbLinha);
            this.Controls.Add(this.lblAtributo);
            this.Controls.Add(this.cmbAtributo);
            this.Controls.Add(this.lblDesconto);
            this.Controls.Add(this.txtDesconto);
            this.Controls.Add(this.btnIncluir);
            this.Controls.Add(this.btnAlterar);
            this.Controls.Add(this.btnExcluir);
            this.Controls.Add(this.btnSair);
            this.MinimizeBox = false;
            this.Name = "frm_condCom";
            this.ShowIcon = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Condições Comerciais";
            this.Load += new System.EventHandler(this.frm_condCom_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgvCondicoes)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label lblFornecedor;
        private System.Windows.Forms.ComboBox cmbFornecedor;
        private System.Windows.Forms.DataGridView dgvCondicoes;
        private System.Windows.Forms.Label lblFabricante;
        private System.Windows.Forms.ComboBox cmbFabricante;
        private System.Windows.Forms.Label lblLinha;
        private System.Windows.Forms.ComboBox cmbLinha;
        private System.Windows.Forms.Label lblAtributo;
        private System.Windows.Forms.ComboBox cmbAtributo;
        private System.Windows.Forms.Label lblDesconto;
        private System.Windows.Forms.TextBox txtDesconto;
        private System.Windows.Forms.Button btnIncluir;
        private System.Windows.Forms.Button btnAlterar;
        private System.Windows.Forms.Button btnExcluir;
        private System.Windows.Forms.Button btnSair;
    }
}
