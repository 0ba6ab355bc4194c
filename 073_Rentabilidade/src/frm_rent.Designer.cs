using System;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Data;
using Conexao;
using Almevik;
using static Conexao.ADOSeven;
using Auxiliares;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Linq;


namespace Rentabilidade
{
    public partial class frm_rent : Form
    {
        #region "PRIVADAS"
        private char cCaseQuery;
        private object objConn = new Object();
        private object objCmd = new Object();
        private StringBuilder sbUpdate = new StringBuilder();
        private StringBuilder sbQuery = new StringBuilder();
        private SqlDataAdapter sqlAdap = new SqlDataAdapter();
        private string sCodLoja;
        private DataTable _dtBanco = new DataTable();
        private bool bVer;
        private DataGridViewCheckBoxColumn sel = new DataGridViewCheckBoxColumn();
        private bool bCell;
        private bool _bSel;
        private enum Colunas
        {
            Marcar = 20
        }

        private int iLine, iColum;
        DataTable _dtGrid;
        private bool _bImposto;
        private int _iPosicao;
        private ProPublicas.PadraoSelecao oSel;
        private Sel001.FrmSel001 frmSel001 = new Sel001.FrmSel001();
        private int iCntChk;
        Conexao.Util.Server strDados;
        GenericSql _ado = new GenericSql();
        Data oData = new Data();
        classeDb dbAdm = new classeDb();
        string sWhere;
        private Exception Ex = new Exception();
        private GenericCommand _oComand = new GenericCommand();
        private FrmShowAlert oMsg = new FrmShowAlert();
        private FrmShowAlert oMsgUpdate = new FrmShowAlert();
        #endregion

        #region "Controles"
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox tb_ultVend;
        private System.Windows.Forms.TextBox tb_curVal;
        private System.Windows.Forms.TextBox tb_val;
        private System.Windows.Forms.TextBox tb_ultComp;
        private System.Windows.Forms.Label lbl_ultVend;
        private System.Windows.Forms.Label lbl_curVal;
        private System.Windows.Forms.Label lbl_rankVal;
        private System.Windows.Forms.Label lbl_fornecedor;
        private System.Windows.Forms.Label lbl_val;
        private System.Windows.Forms.Label lbl_ultComp;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TextBox tb_qtdLet;
        private System.Windows.Forms.TextBox tb_qtdNum;
        private System.Windows.Forms.TextBox tb_fornecedor;
        private System.Windows.Forms.Label lbl_qtdLet;
        private System.Windows.Forms.Label lbl_qtdNum;
        private System.Windows.Forms.TextBox tb_rnkVal;
        private System.Windows.Forms.Label lbl_emb;
        private System.Windows.Forms.TextBox tb_emb;
        private System.Windows.Forms.Button bt_marcar;
        private System.Windows.Forms.Button bt_ini;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.DataGridView rent_dataGrid;
        private System.Windows.Forms.Button bt_todos;
        private System.Windows.Forms.Button bt_sair;
        private System.Windows.Forms.Button F12button;
        #endregion

        #region "Designer"
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frm_rent));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tb_ultVend = new System.Windows.Forms.TextBox();
            this.tb_qtdLet = new System.Windows.Forms.TextBox();
            this.tb_curVal = new System.Windows.Forms.TextBox();
            this.tb_rnkVal = new System.Windows.Forms.TextBox();
            this.tb_emb = new System.Windows.Forms.TextBox();
            this.tb_qtdNum = new System.Windows.Forms.TextBox();
            this.tb_val = new System.Windows.Forms.TextBox();
            this.tb_fornecedor = new System.Windows.Forms.TextBox();
            this.tb_ultComp = new System.Windows.Forms.TextBox();
            this.lbl_ultVend = new System.Windows.Forms.Label();
            this.lbl_curVal = new System.Windows.Forms.Label();
            this.lbl_qtdLet = new System.Windows.Forms.Label();
            this.lbl_emb = new System.Windows.Forms.Label();
            this.lbl_qtdNum = new System.Windows.Forms.Label();
            this.lbl_rankVal = new System.Windows.Forms.Label();
            this.lbl_fornecedor = new System.Windows.Forms.Label();
            this.lbl_val = new System.Windows.Forms.Label();
            this.lbl_ultComp = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.F12button = new System.Windows.Forms.Button();
            this.bt_todos = new System.Windows.Forms.Button();
            this.bt_marcar = new System.Windows.Forms.Button();
            this.bt_sair = new System.Windows.Forms.Button();
            this.bt_ini = new System.Windows.Forms.Button();
            this.panel3 = new System.Windows.Forms.Panel();
            this.rent_dataGrid = new System.Windows.Forms.DataGridView();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rent_dataGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Controls.Add(this.tb_ultVend);
            this.panel1.Controls.Add(this.tb_qtdLet);
            this.panel1.Controls.Add(this.tb_curVal);
            this.panel1.Controls.Add(this.tb_rnkVal);
            this.panel1.Controls.Add(this.tb_emb);
            this.panel1.Controls.Add(this.tb_qtdNum);
            this.panel1.Controls.Add(this.tb_val);
            this.panel1.Controls.Add(this.tb_fornecedor);
            this.panel1.Controls.Add(this.tb_ultComp);
            this.panel1.Controls.Add(this.lbl_ultVend);
            this.panel1.Controls.Add(this.lbl_curVal);
            this.panel1.Controls.Add(this.lbl_qtdLet);
            this.panel1.Controls.Add(this.lbl_emb);
            this.panel1.Controls.Add(this.lbl_qtdNum);
            this.panel1.Controls.Add(this.lbl_rankVal);
            this.panel1.Controls.Add(this.lbl_fornecedor);
            this.panel1.Controls.Add(this.lbl_val);
            this.panel1.Controls.Add(this.lbl_ultComp);
            this.panel1.Controls.Add(this.panel2);
            this.panel1.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panel1.Location = new System.Drawing.Point(6, 5);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(772, 202);
            this.panel1.TabIndex = 0;
            // 
            // tb_ultVend
            // 
            this.tb_ultVend.Enabled = false;
            this.tb_ultVend.Location = new System.Drawing.Point(128, 52);
            this.tb_ultVend.Name = "tb_ultVend";
            this.tb_ultVend.Size = new System.Drawing.Size(88, 26);
            this.tb_ultVend.TabIndex = 2;
            this.tb_ultVend.Text = "/ /";
            this.tb_ultVend.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_qtdLet
            // 
            this.tb_qtdLet.Enabled = false;
            this.tb_qtdLet.Location = new System.Drawing.Point(478, 88);
            this.tb_qtdLet.Name = "tb_qtdLet";
            this.tb_qtdLet.Size = new System.Drawing.Size(30, 26);
            this.tb_qtdLet.TabIndex = 2;
            this.tb_qtdLet.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_curVal
            // 
            this.tb_curVal.Enabled = false;
            this.tb_curVal.Location = new System.Drawing.Point(356, 88);
            this.tb_curVal.Name = "tb_curVal";
            this.tb_curVal.Size = new System.Drawing.Size(30, 26);
            this.tb_curVal.TabIndex = 2;
            this.tb_curVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_rnkVal
            // 
            this.tb_rnkVal.Enabled = false;
            this.tb_rnkVal.Location = new System.Drawing.Point(356, 48);
            this.tb_rnkVal.Name = "tb_rnkVal";
            this.tb_rnkVal.Size = new System.Drawing.Size(68, 26);
            this.tb_rnkVal.TabIndex = 2;
            this.tb_rnkVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_emb
            // 
            this.tb_emb.Enabled = false;
            this.tb_emb.Location = new System.Drawing.Point(128, 88);
            this.tb_emb.Name = "tb_emb";
            this.tb_emb.Size = new System.Drawing.Size(68, 26);
            this.tb_emb.TabIndex = 2;
            this.tb_emb.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_qtdNum
            // 
            this.tb_qtdNum.Enabled = false;
            this.tb_qtdNum.Location = new System.Drawing.Point(478, 48);
            this.tb_qtdNum.Name = "tb_qtdNum";
            this.tb_qtdNum.Size = new System.Drawing.Size(68, 26);
            this.tb_qtdNum.TabIndex = 2;
            this.tb_qtdNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_val
            // 
            this.tb_val.Enabled = false;
            this.tb_val.Location = new System.Drawing.Point(284, 13);
            this.tb_val.Name = "tb_val";
            this.tb_val.Size = new System.Drawing.Size(90, 26);
            this.tb_val.TabIndex = 2;
            this.tb_val.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // tb_fornecedor
            // 
            this.tb_fornecedor.Enabled = false;
            this.tb_fornecedor.Location = new System.Drawing.Point(494, 10);
            this.tb_fornecedor.Name = "tb_fornecedor";
            this.tb_fornecedor.Size = new System.Drawing.Size(207, 26);
            this.tb_fornecedor.TabIndex = 2;
            // 
            // tb_ultComp
            // 
            this.tb_ultComp.Enabled = false;
            this.tb_ultComp.Location = new System.Drawing.Point(128, 13);
            this.tb_ultComp.Name = "tb_ultComp";
            this.tb_ultComp.Size = new System.Drawing.Size(88, 26);
            this.tb_ultComp.TabIndex = 2;
            this.tb_ultComp.Text = "/ /";
            this.tb_ultComp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // lbl_ultVend
            // 
            this.lbl_ultVend.AutoSize = true;
            this.lbl_ultVend.Location = new System.Drawing.Point(0, 55);
            this.lbl_ultVend.Name = "lbl_ultVend";
            this.lbl_ultVend.Size = new System.Drawing.Size(109, 19);
            this.lbl_ultVend.TabIndex = 1;
            this.lbl_ultVend.Text = "Ultima Venda";
            // 
            // lbl_curVal
            // 
            this.lbl_curVal.AutoSize = true;
            this.lbl_curVal.Location = new System.Drawing.Point(230, 92);
            this.lbl_curVal.Name = "lbl_curVal";
            this.lbl_curVal.Size = new System.Drawing.Size(102, 19);
            this.lbl_curVal.TabIndex = 1;
            this.lbl_curVal.Text = "Curva  Valor";
            // 
            // lbl_qtdLet
            // 
            this.lbl_qtdLet.AutoSize = true;
            this.lbl_qtdLet.Location = new System.Drawing.Point(430, 92);
            this.lbl_qtdLet.Name = "lbl_qtdLet";
            this.lbl_qtdLet.Size = new System.Drawing.Size(45, 19);
            this.lbl_qtdLet.TabIndex = 1;
            this.lbl_qtdLet.Text = "Qtde";
            // 
            // lbl_emb
            // 
            this.lbl_emb.AutoSize = true;
            this.lbl_emb.Location = new System.Drawing.Point(0, 92);
            this.lbl_emb.Name = "lbl_emb";
            this.lbl_emb.Size = new System.Drawing.Size(99, 19);
            this.lbl_emb.TabIndex = 1;
            this.lbl_emb.Text = "Embalagem";
            // 
            // lbl_qtdNum
            // 
            this.lbl_qtdNum.AutoSize = true;
            this.lbl_qtdNum.Location = new System.Drawing.Point(430, 52);
            this.lbl_qtdNum.Name = "lbl_qtdNum";
            this.lbl_qtdNum.Size = new System.Drawing.Size(45, 19);
            this.lbl_qtdNum.TabIndex = 1;
            this.lbl_qtdNum.Text = "Qtde";
            // 
            // lbl_rankVal
            // 
            this.lbl_rankVal.AutoSize = true;
            this.lbl_rankVal.Location = new System.Drawing.Point(230, 52);
            this.lbl_rankVal.Name = "lbl_rankVal";
            this.lbl_rankVal.Size = new System.Drawing.Size(120, 19);
            this.lbl_rankVal.TabIndex = 1;
            this.lbl_rankVal.Text = "Ranking  Valor";
            // 
            // lbl_fornecedor
            // 
            this.lbl_fornecedor.AutoSize = true;
            this.lbl_fornecedor.Location = new System.Drawing.Point(390, 13);
            this.lbl_fornecedor.Name = "lbl_fornecedor";
            this.lbl_fornecedor.Size = new System.Drawing.Size(98, 19);
            this.lbl_fornecedor.TabIndex = 1;
            this.lbl_fornecedor.Text = "Fornecedor";
            // 
            // lbl_val
            // 
            this.lbl_val.AutoSize = true;
            this.lbl_val.Location = new System.Drawing.Point(230, 13);
            this.lbl_val.Name = "lbl_val";
            this.lbl_val.Size = new System.Drawing.Size(48, 19);
            this.lbl_val.TabIndex = 1;
            this.lbl_val.Text = "Valor";
            // 
            // lbl_ultComp
            // 
            this.lbl_ultComp.AutoSize = true;
            this.lbl_ultComp.Location = new System.Drawing.Point(0, 13);
            this.lbl_ultComp.Name = "lbl_ultComp";
            this.lbl_ultComp.Size = new System.Drawing.Size(122, 19);
            this.lbl_ultComp.TabIndex = 1;
            this.lbl_ultComp.Text = "Última Compra";
            // 
            // panel2
            // 
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Controls.Add(this.F12button);
            this.panel2.Controls.Add(this.bt_todos);
            this.panel2.Controls.Add(this.bt_marcar);
            this.panel2.Controls.Add(this.bt_sair);
            this.panel2.Controls.Add(this.bt_ini);
            this.panel2.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.panel2.Location = new System.Drawing.Point(8, 132);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(754, 61);
            this.panel2.TabIndex = 0;
            // 
            // F12button
            // 
            this.F12button.Image = ((System.Drawing.Image)(resources.GetObject("F12button.Image")));
            this.F12button.Location = new System.Drawing.Point(609, 14);
            this.F12button.Name = "F12button";
            this.F12button.Size = new System.Drawing.Size(110, 33);
            this.F12button.TabIndex = 1;
            this.F12button.Text = "F12";
            this.F12button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12button.UseVisualStyleBackColor = true;
            this.F12button.Click += new System.EventHandler(this.F12button_Click);
            // 
            // bt_todos
            // 
            this.bt_todos.Image = ((System.Drawing.Image)(resources.GetObject("bt_todos.Image")));
            this.bt_todos.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_todos.Location = new System.Drawing.Point(375, 14);
            this.bt_todos.Name = "bt_todos";
            this.bt_todos.Size = new System.Drawing.Size(110, 33);
            this.bt_todos.TabIndex = 0;
            this.bt_todos.Text = "F6";
            this.bt_todos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_todos.UseVisualStyleBackColor = true;
            this.bt_todos.Click += new System.EventHandler(this.bt_todos_Click);
            // 
            // bt_marcar
            // 
            this.bt_marcar.Image = ((System.Drawing.Image)(resources.GetObject("bt_marcar.Image")));
            this.bt_marcar.Location = new System.Drawing.Point(259, 14);
            this.bt_marcar.Name = "bt_marcar";
            this.bt_marcar.Size = new System.Drawing.Size(110, 33);
            this.bt_marcar.TabIndex = 0;
            this.bt_marcar.Text = "F5";
            this.bt_marcar.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_marcar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_marcar.UseVisualStyleBackColor = true;
            this.bt_marcar.Click += new System.EventHandler(this.bt_marcar_Click);
            // 
            // bt_sair
            // 
            this.bt_sair.Image = ((System.Drawing.Image)(resources.GetObject("bt_sair.Image")));
            this.bt_sair.Location = new System.Drawing.Point(492, 14);
            this.bt_sair.Name = "bt_sair";
            this.bt_sair.Size = new System.Drawing.Size(110, 33);
            this.bt_sair.TabIndex = 0;
            this.bt_sair.Text = "F9";
            this.bt_sair.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.bt_sair.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_sair.UseVisualStyleBackColor = true;
            this.bt_sair.Click += new System.EventHandler(this.bt_sair_Click);
            // 
            // bt_ini
            // 
            this.bt_ini.Image = ((System.Drawing.Image)(resources.GetObject("bt_ini.Image")));
            this.bt_ini.Location = new System.Drawing.Point(143, 14);
            this.bt_ini.Name = "bt_ini";
            this.bt_ini.Size = new System.Drawing.Size(110, 33);
            this.bt_ini.TabIndex = 0;
            this.bt_ini.Text = "F2 - Inicializa";
            this.bt_ini.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.bt_ini.UseVisualStyleBackColor = true;
            this.bt_ini.Click += new System.EventHandler(this.bt_ini_Click);
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.rent_dataGrid);
            this.panel3.Location = new System.Drawing.Point(6, 214);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(772, 378);
            this.panel3.TabIndex = 2;
            // 
            // rent_dataGrid
            // 
            this.rent_dataGrid.AllowUserToAddRows = false;
            this.rent_dataGrid.AllowUserToDeleteRows = false;
            this.rent_dataGrid.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rent_dataGrid.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.rent_dataGrid.BackgroundColor = System.Drawing.Color.White;
            this.rent_dataGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.rent_dataGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.rent_dataGrid.GridColor = System.Drawing.Color.Black;
            this.rent_dataGrid.Location = new System.Drawing.Point(0, 0);
            this.rent_dataGrid.MultiSelect = false;
            this.rent_dataGrid.Name = "rent_dataGrid";
            this.rent_dataGrid.ReadOnly = true;
            this.rent_dataGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None;
            this.rent_dataGrid.RowHeadersVisible = false;
            this.rent_dataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rent_dataGrid.RowsDefaultCellStyle = dataGridViewCellStyle2;
            this.rent_dataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
            this.rent_dataGrid.Size = new System.Drawing.Size(772, 378);
            this.rent_dataGrid.StandardTab = true;
            this.rent_dataGrid.TabIndex = 0;
            this.rent_dataGrid.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.rent_dataGrid_CellClick);
            this.rent_dataGrid.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.rent_dataGrid_CellContentClick);
            this.rent_dataGrid.CellValidated += new System.Windows.Forms.DataGridViewCellEventHandler(this.rent_dataGrid_CellValidated);
            this.rent_dataGrid.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.rent_dataGrid_KeyPress);
            // 
            // frm_rent
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 14F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 605);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.panel1);
            this.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "frm_rent";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Rentabilidade";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frm_rent_FormClosing);
            this.Load += new System.EventHandler(this.frm_rent_Load);
            this.KeyUp += new System.Windows.Forms.KeyEventHandler(this.frm_rent_KeyUp);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.rent_dataGrid)).EndInit();
            this.ResumeLayout(false);
        }
        #endregion

        #region "Eventos"

        private void rent_dataGrid_CellClick(object sender, DataGridViewCellEventArgs e)
        {
            try
            {
                mudaLinha();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro rent_dataGrid_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        protected void rent_dataGrid_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {
            int iColumnIndex = 0;
            try
            {
                iLine = rent_dataGrid.CurrentRow.Index;
                iColum = rent_dataGrid.CurrentCell.ColumnIndex;
                iColumnIndex = rent_dataGrid.Columns["Seleciona"].Index;

                if (iColum == iColumnIndex)
                {
                    if (!bool.Parse(rent_dataGrid.Rows[iLine].Cells[iColum].EditedFormattedValue.ToString()))
                    {
                        rent_dataGrid.Rows[iLine].Cells[iColum].Value = true;
                        iCntChk = iCntChk + 1;
                    }
                    else
                    {
                        rent_dataGrid.Rows[iLine].Cells[iColum].Value = false;
                        iCntChk = iCntChk - 1;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro rent_dataGrid_CellContentClick", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void bt_ini_Click(object sender, EventArgs e)
        {
            DialogResult diaRes = DialogResult.None;
            SMessages oMsg = new SMessages();
            try
            {
                if (bt_ini.Enabled)
                {
                    bt_ini.Enabled = false;
                    if (rent_dataGrid.RowCount > 0 && iCntChk > 0)
                    {
                        if (MessageBox.Show(this, "Esta função INICIALIZA o Preço de Custo dos Produtos Marcados ! \n\nConfirma Processamento ?",
                                                  "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                        {
                            IWin32Window owner = this;
                            diaRes = oMsg.SvMsgBox("Atenção", "Inicialização :", MessageBoxIcon.Asterisk,
                                                   "OK;Yes;No;Cancel;", "&Compra;&Calculada;&Ultima Compra;&Cancelar;", ref owner, DialogResult.None, ContentAlignment.MiddleCenter);

                            if (diaRes == DialogResult.OK)
                            {
                                Auxiliar.FechaShow(ref oMsgUpdate);
                                ReiniciaNormal();
                                sisDbAdm(cCaseQuery);
                            }
                            else if (diaRes == DialogResult.Yes)
                            {
                                Auxiliar.FechaShow(ref oMsgUpdate);
                                ReiniciaData(false);
                                sisDbAdm(cCaseQuery);
                            }
                            else if (diaRes == DialogResult.No)
                            {
                                Auxiliar.FechaShow(ref oMsgUpdate);
                                ReiniciaData(true);
                                sisDbAdm(cCaseQuery);
                            }

                        }
                    }
                    bt_ini.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro bt_ini_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                bt_ini.Enabled = true;
            }
        }

        private void bt_marcar_Click(object sender, EventArgs e)
        {
            try
            {
                bt_marcar.Select();
                rent_dataGrid.Select();

                iLine = rent_dataGrid.CurrentRow.Index;
                iColum = Convert.ToInt32(Colunas.Marcar);

                if (!bool.Parse(rent_dataGrid.Rows[iLine].Cells["Seleciona"].EditedFormattedValue.ToString()))
                {
                    rent_dataGrid.Rows[iLine].Cells["Seleciona"].Value = true;
                    iCntChk = iCntChk + 1;
                }
                else
                {
                    rent_dataGrid.Rows[iLine].Cells["Seleciona"].Value = false;
                    iCntChk = iCntChk - 1;
                }
                if (iLine < (rent_dataGrid.Rows.Count - 1))
                {
                    rent_dataGrid.CurrentCell = rent_dataGrid.Rows[iLine + 1].Cells["Seleciona"];
                    mudaLinha();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro bt_marcar_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void bt_todos_Click(object sender, EventArgs e)
        {
            try
            {
                bt_todos.Select();

                iColum = Convert.ToInt32(Colunas.Marcar);

                if (rent_dataGrid.Rows.Count == iCntChk)
                {
                    foreach (DataGridViewRow row in rent_dataGrid.Rows)
                    {
                        row.Cells["Seleciona"].Value = false;
                        iCntChk = iCntChk - 1;
                    }
                }
                else
                {
                    foreach (DataGridViewRow row in rent_dataGrid.Rows)
                    {
                        if (!bool.Parse(row.Cells["Seleciona"].EditedFormattedValue.ToString()))
                        {
                            row.Cells["Seleciona"].Value = true;
                            iCntChk = iCntChk + 1;
                        }
                    }
                }
                mudaLinha();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro bt_todos_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void bt_sair_Click(object sender, EventArgs e)
        {
            try
            {
                if (SMessages.MsgDefault("F9") == DialogResult.Yes)
                {
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro bt_sair_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        private void F12button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F12button.Enabled)
                {
                    F12button.Enabled = false;

                    StringBuilder sbUpate = new StringBuilder();

                    StringBuilder sbLogUpdate = new StringBuilder();


                    bool _bIncln = false;

                    Auxiliar.FechaShow(ref oMsg);
                    oMsg = new FrmShowAlert();
                    oMsg.Show(this);
                    oMsg.lblMSG.Text = "Verificando Produtos!";
                    oMsg.Refresh();
                    oMsg.lblMSG.Refresh();


                    for (int i = 0; i <= (rent_dataGrid.RowCount - 1); i++)
                    {

                        oMsg.lblMSG.Text = "Produtos " + (i + 1);
                        oMsg.Refresh();
                        oMsg.lblMSG.Refresh();

                        DataRow[] drCusto = _dtBanco.Select("COD_PRODUTO = '" + rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString() + "'");
                        if (drCusto.Length > 0)
                        {
                            if (Convert.ToDecimal(drCusto[0]["$ Custo"]) != Convert.ToDecimal(rent_dataGrid.Rows[i].Cells["$ Custo"].Value))
                            {
                                _bIncln = true;
                                sbLogUpdate.AppendLine("PRODUTO: " + rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString() + " CUSTO: " + drCusto[0]["$ Custo"].ToString() + " Para " + rent_dataGrid.Rows[i].Cells["$ Custo"].Value.ToString());
                                sbUpate.AppendLine(classeDb.UpdateCusto(rent_dataGrid.Rows[i].Cells["COD_LOJA"].Value.ToString(), rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString(), Convert.ToDecimal(rent_dataGrid.Rows[i].Cells["$ Custo"].Value), Convert.ToDecimal(rent_dataGrid.Rows[i].Cells["QTA_EMBALAGEM"].Value)));

                            }
                        }

                        if (i > 0 && (i % 50) == 0 && sbUpate.ToString().Trim() != string.Empty)
                        {
                            _oComand.CommandText = sbUpate.ToString();
                            oMsg.lblMSG.Text = "Gravando Produtos " + (i + 1);
                            oMsg.Refresh();
                            oMsg.lblMSG.Refresh();
                            if (_ado.GenericExecSqlNonQuery(_oComand, true, false, true, true) == true)
                            {
                                sbUpate.Clear();
                            }
                        }
                    }

                    if (sbUpate.ToString() != string.Empty)
                    {
                        oMsg.lblMSG.Text = "Gravando Produtos !";
                        oMsg.Refresh();
                        oMsg.lblMSG.Refresh();

                        _oComand.CommandText = sbUpate.ToString();
                        if (_ado.GenericExecSqlNonQuery(_oComand, true, false, true, true) != true)
                        {
                            throw new Exception("Falha ao gravar o custo dos produtos.");
                        }
                    }

                    if (sbLogUpdate.ToString() != string.Empty)
                    {
                        Conexao.Util.Registra_Ocor("Usuário Alterou Custo: \n " + sbLogUpdate.ToString(), oData.DToS(Convert.ToDateTime(Publicas.drEmpresa["DTA_FATURAMENTO"])), ProPublicas.sCodLoja, "P1", ProPublicas.sUser, ProPublicas.sUser);
                    }

                    if (_bIncln)
                    {
                        sisDbAdm(cCaseQuery);
                    }

                    F12button.Enabled = true;
                }


            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                F12button.Enabled = true;
            }
            finally
            {
                Auxiliar.FechaShow(ref oMsg);
            }
        }

        private void CalculaRentabilidade()
        {
            Auxiliar oMat = new Auxiliar();
            try
            {
                if (rent_dataGrid.Enabled && rent_dataGrid.RowCount > 0)
                {
                    int iColuna;
                    int iLinha;

                    iLinha = rent_dataGrid.CurrentRow.Index;
                    iColuna = rent_dataGrid.CurrentCell.ColumnIndex;


                    if ((iLinha >= 0) && (rent_dataGrid.Columns[iColuna].Name == "$ Custo"))
                    {
                        decimal dVal = 0;
                        decimal dPerc = 0;
                        dVal = (decimal)rent_dataGrid.Rows[iLinha].Cells[iColuna].Value - (decimal)rent_dataGrid.Rows[iLinha].Cells["$ Imposto"].Value;
                        dVal = (decimal)rent_dataGrid.Rows[iLinha].Cells["VALOR_VENDA"].Value - dVal;

                        rent_dataGrid.Rows[iLinha].Cells["$ Rentab."].Value = oMat.FormatDec(dVal.ToString(), 2, true);

                        if ((decimal)rent_dataGrid.Rows[iLinha].Cells["VALOR_VENDA"].Value != 0)
                        {
                            dPerc = ((dVal * 100) / ((decimal)rent_dataGrid.Rows[iLinha].Cells["VALOR_VENDA"].Value));
                        }
                        rent_dataGrid.Rows[iLinha].Cells["% Rentab."].Value = oMat.FormatDec(dPerc.ToString(), 2, false);
                    }

                }
            }
            catch (Exception ex)
            {
                throw new Exception("Erro CaclculaRentabilidade /n" + ex.Message);
            }

        }

        #endregion
    }
}
