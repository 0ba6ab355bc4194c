namespace clseCommerce.Forms
{
    partial class FormRelatorios
    {
        private System.ComponentModel.IContainer components = null;
        private Microsoft.Reporting.WinForms.ReportViewer rvRelatorio;
        private System.Windows.Forms.BindingSource clsDadosEtiquetaBindingSource;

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
            Microsoft.Reporting.WinForms.ReportDataSource reportDataSource1 = new Microsoft.Reporting.WinForms.ReportDataSource();
            this.clsDadosEtiquetaBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.rvRelatorio = new Microsoft.Reporting.WinForms.ReportViewer();
            ((System.ComponentModel.ISupportInitialize)(this.clsDadosEtiquetaBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // clsDadosEtiquetaBindingSource
            // 
            this.clsDadosEtiquetaBindingSource.DataSource = typeof(clseCommerce.Report.clsDadosEtiqueta);
            // 
            // rvRelatorio
            // 
            reportDataSource1.Name = "dsDadosEtiqueta";
            reportDataSource1.Value = this.clsDadosEtiquetaBindingSource;
            this.rvRelatorio.LocalReport.DataSources.Add(reportDataSource1);
            this.rvRelatorio.LocalReport.ReportEmbeddedResource = "";
            this.rvRelatorio.Location = new System.Drawing.Point(0, 0);
            this.rvRelatorio.Name = "rvRelatorio";
            this.rvRelatorio.Size = new System.Drawing.Size(396, 246);
            this.rvRelatorio.TabIndex = 0;
            // 
            // FormRelatorios
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(407, 299);
            this.Controls.Add(this.rvRelatorio);
            this.Name = "FormRelatorios";
            this.Text = "Relatórios";
            this.Load += new System.EventHandler(this.FormRelEtiqueta_Load);
            ((System.ComponentModel.ISupportInitialize)(this.clsDadosEtiquetaBindingSource)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
