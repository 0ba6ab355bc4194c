namespace clsReport {
    partial class FormReport {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.reportViewerRelatorio = new Microsoft.Reporting.WinForms.ReportViewer();
            this.SuspendLayout();
            // 
            // reportViewerRelatorio
            // 
            this.reportViewerRelatorio.LocalReport.ReportEmbeddedResource = "";
            this.reportViewerRelatorio.Location = new System.Drawing.Point(0, 0);
            this.reportViewerRelatorio.Margin = new System.Windows.Forms.Padding(1);
            this.reportViewerRelatorio.Name = "reportViewerRelatorio";
            this.reportViewerRelatorio.Size = new System.Drawing.Size(396, 246);
            this.reportViewerRelatorio.TabIndex = 0;
            this.reportViewerRelatorio.RenderingComplete += new Microsoft.Reporting.WinForms.RenderingCompleteEventHandler(this.reportViewerRelatorio_RenderingComplete_1);
            // 
            // FormReport
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(434, 323);
            this.Controls.Add(this.reportViewerRelatorio);
            this.Name = "FormReport";
            this.Text = "Relatório";
            this.Load += new System.EventHandler(this.FormReport_Load);
            this.ResumeLayout(false);

        }

        #endregion

    }
}
