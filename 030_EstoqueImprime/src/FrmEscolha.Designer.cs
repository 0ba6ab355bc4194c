namespace Estoque_Imprime
{
    partial class FrmEscolha
    {
        private void InitializeComponent()
        {
            this.VencidosButton = new System.Windows.Forms.Button();
            this.NivelButton = new System.Windows.Forms.Button();
            this.PbmButton = new System.Windows.Forms.Button();
            this.ProdutosButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // VencidosButton
            // 
            this.VencidosButton.Location = new System.Drawing.Point(12, 12);
            this.VencidosButton.Name = "VencidosButton";
            this.VencidosButton.Size = new System.Drawing.Size(240, 30);
            this.VencidosButton.TabIndex = 0;
            this.VencidosButton.Text = "Produtos Vencidos";
            this.VencidosButton.Click += new System.EventHandler(this.VencidosButton_Click);
            // 
            // NivelButton
            // 
            this.NivelButton.Location = new System.Drawing.Point(12, 48);
            this.NivelButton.Name = "NivelButton";
            this.NivelButton.Size = new System.Drawing.Size(240, 30);
            this.NivelButton.TabIndex = 1;
            this.NivelButton.Text = "Nível de Serviço";
            this.NivelButton.Click += new System.EventHandler(this.NivelButton_Click);
            // 
            // PbmButton
            // 
            this.PbmButton.Location = new System.Drawing.Point(12, 84);
            this.PbmButton.Name = "PbmButton";
            this.PbmButton.Size = new System.Drawing.Size(240, 30);
            this.PbmButton.TabIndex = 2;
            this.PbmButton.Text = "PBM";
            this.PbmButton.Click += new System.EventHandler(this.PbmButton_Click);
            // 
            // ProdutosButton
            // 
            this.ProdutosButton.Location = new System.Drawing.Point(12, 120);
            this.ProdutosButton.Name = "ProdutosButton";
            this.ProdutosButton.Size = new System.Drawing.Size(240, 30);
            this.ProdutosButton.TabIndex = 3;
            this.ProdutosButton.Text = "Produtos";
            this.ProdutosButton.Click += new System.EventHandler(this.ProdutosButton_Click);
            // 
            // FrmEscolha
            // 
            this.ClientSize = new System.Drawing.Size(264, 162);
            this.Controls.Add(this.VencidosButton);
            this.Controls.Add(this.NivelButton);
            this.Controls.Add(this.PbmButton);
            this.Controls.Add(this.ProdutosButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FrmEscolha";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Relatórios de Estoque";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button VencidosButton;
        private System.Windows.Forms.Button NivelButton;
        private System.Windows.Forms.Button PbmButton;
        private System.Windows.Forms.Button ProdutosButton;
    }
}
