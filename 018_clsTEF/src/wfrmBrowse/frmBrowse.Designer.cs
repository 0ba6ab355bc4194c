namespace wfrmBrowse
{
    partial class frmBrowse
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
            this.dgBrowse = new System.Windows.Forms.DataGridView();
            ((System.ComponentModel.ISupportInitialize)(this.dgBrowse)).BeginInit();
            this.SuspendLayout();
            // 
            // dgBrowse
            // 
            this.dgBrowse.AllowUserToAddRows = false;
            this.dgBrowse.AllowUserToDeleteRows = false;
            this.dgBrowse.AllowUserToOrderColumns = true;
            this.dgBrowse.AllowUserToResizeRows = false;
            this.dgBrowse.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgBrowse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgBrowse.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgBrowse.GridColor = System.Drawing.Color.DarkGray;
            this.dgBrowse.Location = new System.Drawing.Point(1, 1);
            this.dgBrowse.MultiSelect = false;
            this.dgBrowse.Name = "dgBrowse";
            this.dgBrowse.RowHeadersVisible = false;
            this.dgBrowse.Size = new System.Drawing.Size(564, 241);
            this.dgBrowse.TabIndex = 2;
            this.dgBrowse.CellMouseDoubleClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgBrowse_CellMouseDoubleClick);
            this.dgBrowse.KeyDown += new System.Windows.Forms.KeyEventHandler(this.dgBrowse_KeyDown);
            // 
            // frmBrowse
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(567, 244);
            this.Controls.Add(this.dgBrowse);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmBrowse";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Load += new System.EventHandler(this.frmBrowse_Load);
            ((System.ComponentModel.ISupportInitialize)(this.dgBrowse)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        public System.Data.DataTable dtGrid;
        public System.Windows.Forms.DataGridView dgBrowse;
    }
}
