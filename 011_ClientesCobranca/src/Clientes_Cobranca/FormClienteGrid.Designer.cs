using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Clientes_Cobranca
{
    partial class FormClienteGrid
    {
        /// <summary>
        /// Variável de designer necessária.
        /// </summary>
        private IContainer components;
        private DataGridView dtg_Cliente;
        internal Button F12Button;
        internal Button F9Button;
        private Button bt_todos;
        private Button bt_marcar;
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClienteGrid));
            this.dtg_Cliente = new System.Windows.Forms.DataGridView();
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.bt_todos = new System.Windows.Forms.Button();
            this.bt_marcar = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.dtg_Cliente)).BeginInit();
            this.SuspendLayout();
            // 
            // dtg_Cliente
            // 
            this.dtg_Cliente.AllowUserToAddRows = false;
            this.dtg_Cliente.AllowUserToDeleteRows = false;
            this.dtg_Cliente.AllowUserToOrderColumns = true;
            this.dtg_Cliente.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dtg_Cliente.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dtg_Cliente.Location = new System.Drawing.Point(0, 0);
            this.dtg_Cliente.MultiSelect = false;
            this.dtg_Cliente.Name = "dtg_Cliente";
            this.dtg_Cliente.ReadOnly = true;
            this.dtg_Cliente.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.dtg_Cliente.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dtg_Cliente.ShowEditingIcon = false;
            this.dtg_Cliente.Size = new System.Drawing.Size(584, 214);
            this.dtg_Cliente.TabIndex = 0;
            // 
            // F12Button
            // 
            this.F12Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.Location = new System.Drawing.Point(295, 222);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(100, 30);
            this.F12Button.TabIndex = 46;
            this.F12Button.Text = "F12";
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // F9Button
            // 
            this.F9Button.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.Location = new System.Drawing.Point(189, 222);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(100, 30);
            this.F9Button.TabIndex = 47;
            this.F9Button.Text = "F9";
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // bt_todos
            // 
            this.bt_todos.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.bt_todos.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bt_todos.Image = ((System.Drawing.Image)(resources.GetObject("bt_todos.Image")));
            this.bt_todos.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_todos.Location = new System.Drawing.Point(103, 221);
            this.bt_todos.Name = "bt_todos";
            this.bt_todos.Size = new System.Drawing.Size(100, 30);
            this.bt_todos.TabIndex = 61;
            this.bt_todos.Text = "F6";
            this.bt_todos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_todos.UseVisualStyleBackColor = true;
            this.bt_todos.Click += new System.EventHandler(this.bt_todos_Click);
            // 
            // bt_marcar
            // 
            this.bt_marcar.Anchor = System.Windows.Forms.AnchorStyles.Bottom;
            this.bt_marcar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.bt_marcar.Image = ((System.Drawing.Image)(resources.GetObject("bt_marcar.Image")));
            this.bt_marcar.Location = new System.Drawing.Point(2, 220);
            this.bt_marcar.Name = "bt_marcar";
            this.bt_marcar.Size = new System.Drawing.Size(100, 30);
            this.bt_marcar.TabIndex = 60;
            this.bt_marcar.Text = "F5";
            this.bt_marcar.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_marcar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_marcar.UseVisualStyleBackColor = true;
            this.bt_marcar.Click += new System.EventHandler(this.bt_marcar_Click);
            // 
            // FormClienteGrid
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(584, 262);
            this.ControlBox = false;
            this.Controls.Add(this.bt_todos);
            this.Controls.Add(this.bt_marcar);
            this.Controls.Add(this.F9Button);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.dtg_Cliente);
            this.KeyPreview = true;
            this.Name = "FormClienteGrid";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Cliente";
            this.Load += new System.EventHandler(this.FormClienteGrid_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormClienteGrid_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.dtg_Cliente)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        
    }
}
