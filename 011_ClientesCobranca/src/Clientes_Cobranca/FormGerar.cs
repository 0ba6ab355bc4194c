/*
 * Lets the user pick a bank account and either one client or all open titles, enter an emission or
 * due-date range, and load the matching receivable titles into a grid with a checkbox column. From
 * there, a remittance (F12), individual boletos (F3) or one unified boleto (F2) can be generated,
 * or the account data edited (F4). Load builds oCobranca and fills the account combo; Enter in the
 * client box sets sCodigo, _drCliente and bTodosTitulos; Enter in the end-date box runs
 * tb_Ate_Enter, which queries, binds and checks every row. Each action reruns tb_Ate_Enter with
 * the saved _sDtDe/_sDtAte so the grid shows updated flags. GetIndexBancoConta parses the combo
 * text written by PreencherCombo, so the two must keep the same format.
 */
using Auxiliares;
using TorneRia;
using Almevik;
using Boleto;
using Cobranca;
using Conexao;
using static Conexao.ADOSeven;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ZenreRa;
using Publicas = Auxiliares.Publicas;

namespace Clientes_Cobranca
{
    public partial class FormGerar : Form
    {
        FormClienteGrid oFormClienteGrid;
        Auxiliares.FrmShowAlert fMsg;
        FormSalvarAquivo SalvaArq = new FormSalvarAquivo();
        Conexao.GenericCommand oCommand = new Conexao.GenericCommand();
        /// <summary>
        /// Passed by ref to every GenericReadSql call in this form as its error holder.
        /// </summary>
        Exception Ex = new Exception();
        GenericSql oAdo = new GenericSql();
        /// <summary>
        /// One checkbox column instance, added to the grid on every load by montaGrid; Confirmar,
        /// Boleto and Unificar read the checked rows through its name "seleciona".
        /// </summary>
        DataGridViewCheckBoxColumn sel = new DataGridViewCheckBoxColumn();

        DirectoryInfo info = new DirectoryInfo("../..");
        CommandCobranca CommandCobranca = new CommandCobranca();

        /// <summary>
        /// Result of the last successful or attempted title query; montaGrid binds it as the grid's
        /// DataSource.
        /// </summary>
        DataTable dtTitulo;

        /// <summary>
        /// Stays null until FormGerar_Load builds it; it holds the bank/account register used by
        /// the combo, GetIndexBancoConta, F4 and remittance generation.
        /// </summary>
        Cobranca.clsCobranca oCobranca = null;
        /// <summary>
        /// Client code from the lookup form; set to "" when the user chooses all open titles.
        /// </summary>
        private String sCodigo;
        /// <summary>
        /// Date texts of the last query that returned rows; actions copy them back into the date
        /// boxes before reloading.
        /// </summary>
        private String _sDtDe;
        private String _sDtAte;
        private Auxiliares.Data _oData = new Auxiliares.Data();
        /// <summary>
        /// True when the client box was left empty and the user confirmed consulting all open
        /// titles; it lets tb_Ate_Enter run without sCodigo.
        /// </summary>
        private bool bTodosTitulos = false;
        /// <summary>
        /// Only the out target of decimal.TryParse in tb_cliente_Enter.
        /// </summary>
        decimal dNumConvert;
        /// <summary>
        /// Count of checked rows kept by bt_marcar_Click and bt_todos_Click; bt_todos_Click
        /// compares it with the row count to decide between checking and unchecking.
        /// </summary>
        int iCntChk;
        /// <summary>
        /// Client row returned by the lookup form; Boleto and Unificar refuse to run while it is
        /// null, so they are not available in the all-titles mode.
        /// </summary>
        DataRow _drCliente;

        #region FormGerar de Títulos de Contas 
        /// <summary>
        /// Overrides some designer settings: the minimize box is turned on, while WndProc redirects
        /// minimizing instead of shrinking the form.
        /// </summary>
        public FormGerar()
        {
            InitializeComponent();
            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Gerar";
            // Uses the designed size as the minimum so the anchored panels and grid cannot shrink
            // below their layout.
            this.MinimumSize = new System.Drawing.Size(this.Width,
                                                       this.Height);
            this.ControlBox = true;
            this.ShowInTaskbar = false;
            // DropDownList makes the combo text always one of the PreencherCombo entries, which
            // GetIndexBancoConta parses back into indices.
            comboBoxBancoConta.DropDownStyle = ComboBoxStyle.DropDownList;
            // Widens the list by 100 pixels because each entry is padded to fixed widths and is
            // longer than the box.
            comboBoxBancoConta.DropDownWidth = comboBoxBancoConta.DropDownWidth + 100;
        }

        /// <summary>
        /// Prepares the form: the shared connection, the bank register, the account combo and the
        /// input-mode control state; any failure shows the message and closes the form.
        /// </summary>
        private void FormGerar_Load(object sender, EventArgs e)
        {
            Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);
            try
            {
                // The connection must be on oCommand before clsCobranca is built, since the
                // command object is handed to it.
                oCommand.Connection = Conexao.GenericCommand.GenericConnection;

                // Obtém dados de bancos e contas
                Auxiliares.Auxiliar.IniciaShow(ref fMsg, "Buscando Informações de Bancos/Contas...", this, 0, false);
                oCobranca = new Cobranca.clsCobranca(this, oCommand);
                // Sets SelectedIndex to 0; with no accounts loaded that assignment throws, and the
                // catch below shows the message and closes the form.
                PreencherCombo();

                // Checking this radio raises rb_Venc_CheckedChanged, which sets lbl_periodo to
                // match the emission filter.
                rb_Emiss.Checked = true;
                bTodosTitulos = false; 

                // State 10: only F9 among the action buttons, the filters enabled and the grid
                // disabled.
                Habilitar(10);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                this.Close();
            }
            finally
            {
                Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);
            }
        }

        /// <summary>
        /// Validates client and dates, builds the title query, loads it into dtTitulo and shows it;
        /// returns true only when rows were found and the grid was rebuilt. F12, Boleto and
        /// Unificar call it again to refresh the grid.
        /// </summary>
        private bool tb_Ate_Enter()
        {
            bool bRetorno = false, data_de = false, data_ate = false;
            Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);
            try
            {
                // A query needs either a client code or the all-titles mode.
                if (string.IsNullOrEmpty(sCodigo) && !bTodosTitulos)
                {
                    MessageBox.Show("É Necessário Selecionar Cliente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    tb_cliente.Focus();
                }
                else 
                {
                    // A date box is validated only when something besides slashes and spaces
                    // remains; a part that int.Parse cannot read throws inside ValidaData and is
                    // reported by the catch below.
                    if (tEditDataDe.Value.Replace("/", "").Trim() != "")
                        data_de = ValidaData(tEditDataDe.Value);

                    if (tEditDataAte.Value.Replace("/", "").Trim() != "")
                        data_ate = ValidaData(tEditDataAte.Value);

                    // With both dates valid, a start after the end clears both flags, so no query
                    // runs.
                    if (data_de && data_ate)
                    {
                        if (Publicas.objDATA.CToD(tEditDataDe.Value) > Publicas.objDATA.CToD(tEditDataAte.Value))
                        {
                            data_de = false;
                            data_ate = false;
                            MessageBox.Show("Data Inicial Maior que Data Final !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            tEditDataDe.Focus();
                        }
                    }
                    else if (!data_de && !data_ate)
                    {
                        MessageBox.Show("Data Inicial e Final Inválidas !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        tEditDataDe.Focus();
                    }

                    // At least one valid date is required to query.
                    if (data_de || data_ate)
                    {
                        // Monta Consulta Títulos (Contas a Receber)
                        oCommand.CommandText = CommandCobranca.SelectTitulo(sCodigo); 

                        // The filter column is the emission date or the due date by radio. A
                        // missing start falls back to the smallest value in the table and a
                        // missing end to CURRENT_TIMESTAMP; a given end gets " 23:59:59" so titles
                        // from the whole last day are included.
                        if (rb_Emiss.Checked == true)
                            oCommand.CommandText += " AND DTA_TITULO_FINANCEIRO BETWEEN " 
                                                + (data_de ?    "'"+ _oData.CToS(tEditDataDe.Value) + "'" : "(SELECT MIN(DTA_TITULO_FINANCEIRO) FROM TB_TITULO_FINANCEIRO)") + " AND " 
                                                + (data_ate ?   "'"+ _oData.CToS(tEditDataAte.Value) +" 23:59:59'" : "CURRENT_TIMESTAMP") + " \n";
                        else
                            oCommand.CommandText += " AND TB_TITULO_FINANCEIRO.DTA_VENCIMENTO BETWEEN "
                                                + (data_de ? "'"+ _oData.CToS(tEditDataDe.Value) + "'" : "(SELECT MIN(DTA_VENCIMENTO) FROM TB_TITULO_FINANCEIRO)") + " AND " 
                                                + (data_ate ? "'"+ _oData.CToS(tEditDataAte.Value) +" 23:59:59'" : "CURRENT_TIMESTAMP") + " \n";

                        // Sorted by store, due date, client name and title number, which is the
                        // order the grid shows.
                        oCommand.CommandText += " ORDER BY \n" +
                                                "    TB_TITULO_FINANCEIRO.COD_LOJA, \n" +
                                                "    TB_TITULO_FINANCEIRO.DTA_VENCIMENTO, \n" +
                                                "    NOME, \n" +
                                                "    NRO_TITULO_FINANCEIRO \n \n";

                        Auxiliares.Auxiliar.IniciaShow(ref fMsg, "Verificando Títulos !", this, 0, false);
                        // A new table on each query, so a previous binding is replaced rather than
                        // appended to.
                        dtTitulo = new DataTable();
                        oAdo.GenericReadSql(ref dtTitulo, oCommand, "Titulos", ref Ex, true);

                        if (dtTitulo.Rows.Count > 0)
                        {
                            // The date texts are saved only when rows were found, so later reloads
                            // reuse the last range that returned titles.
                            if (tEditDataDe.Value.ToString().Replace("/","") != String.Empty)
                                _sDtDe = tEditDataDe.Value.ToString();

                            if (tEditDataAte.Value.ToString().Replace("/", "") != String.Empty)
                                _sDtAte = tEditDataAte.Value.ToString();

                            // Habilitar(11) must run before bt_todos_Click, which does nothing
                            // while bt_todos is disabled.
                            montaGrid();
                            Habilitar(11);

                            // With iCntChk reset to 0 and the grid holding rows, bt_todos_Click
                            // takes its check branch, so every loaded title starts selected.
                            iCntChk = 0;
                            bt_todos_Click(null, null);
                            bRetorno = true;
                        }
                        else
                        {
                            MessageBox.Show("Não foram Localizados Títulos para os Clientes Selecionados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            tb_cliente.Focus();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("tb_Ate_Enter: \n" + ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);
            }

            return bRetorno;
        }

        /// <summary>
        /// Resolves the client box. Empty text asks whether to consult all open titles; non-numeric
        /// text opens the client lookup form. Purely numeric text leaves bChamaForm false, so
        /// nothing changes except _drCliente, cleared just below.
        /// </summary>
        private void tb_cliente_Enter()
        {
            bool bChamaForm = false;
            _drCliente = null;
            
                if (string.IsNullOrEmpty(tb_cliente.Text.Trim()))
                    bChamaForm = (MessageBox.Show("Consultar TODOS os Títulos em Aberto ?", "Atenção", MessageBoxButtons.YesNo,
                                                  MessageBoxIcon.Exclamation) == DialogResult.Yes);
                else
                    bChamaForm = !decimal.TryParse(tb_cliente.Text, out dNumConvert);

                if (bChamaForm)
                {
                    // Text present means the lookup form runs; otherwise this branch was reached
                    // by answering Yes to the all-titles question.
                    if (!string.IsNullOrEmpty(tb_cliente.Text.Trim()))
                    {
                        bTodosTitulos = false;
                        // The lookup form returns the chosen code, the client name shown back in
                        // the box and the client row.
                        oFormClienteGrid = new FormClienteGrid();
                        oFormClienteGrid.sCliente = tb_cliente.Text;
                        oFormClienteGrid.ShowDialog(this);
                        sCodigo = oFormClienteGrid.sCodigo;
                        tb_cliente.Text = oFormClienteGrid.sCliente;
                        _drCliente = oFormClienteGrid._drCliente;
                        oFormClienteGrid.Dispose();
                    }
                    else
                    {
                        bTodosTitulos = true;
                        sCodigo = "";
                    }

                    // Filters are enabled only once a client code exists or the all-titles mode is
                    // on.
                    if (!string.IsNullOrEmpty(sCodigo) || bTodosTitulos)
                    {
                        rb_Emiss.Enabled = true;
                        rb_Venc.Enabled = true;
                        tEditDataDe.Enabled = true;
                        tEditDataAte.Enabled = true;                        

                        // The end date defaults to the company's billing date from
                        // Publicas.drEmpresa.
                        tEditDataAte.Text = Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]);
                    }
                }
            
        }

        /// <summary>
        /// Checks a "dd/MM/yyyy" text: month 1 to 12, year 1900 to 3000, and a day within that
        /// month's length. Fewer than three parts throws an index error, and a non-numeric part
        /// throws from int.Parse. For day 31, month 4 it returns false, since diasMes gives 30.
        /// </summary>
        private bool ValidaData(string sData)
        {
            string[] dtdata = sData.Split('/');
            int iDia, iMes, iAno;

            iDia = int.Parse(dtdata[0]);
            iMes = int.Parse(dtdata[1]);
            iAno = int.Parse(dtdata[2]);

            bool bRetorno = true;
            if ((iMes < 1) || (iMes > 12))
                bRetorno = false;
            else if ((iAno < 1900) || (iAno > 3000))
                bRetorno = false;
            else if ((iDia < 1) || (iDia > (diasMes(iMes, iAno))))
                bRetorno = false;

            return bRetorno;
        }

        /// <summary>
        /// Length of a month from a fixed table; iMes must be 1 to 12, which ValidaData checks
        /// first. February gets 29 in leap years.
        /// </summary>
        private int diasMes(int iMes, int iAno)
        {
            int[] daysInMonth = new int[12] { 31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31 };
            int days = daysInMonth[iMes - 1];
            if (anoBissexto(iAno) && iMes == 2)
            {
                days = 29;
            }
            return days;
        }

        /// <summary>
        /// Gregorian rule: 2024 and 2000 are leap years, 1900 is not, since it divides by 100 but
        /// not by 400.
        /// </summary>
        private bool anoBissexto(int iAno)
        {
            return ((iAno % 4 == 0) && ((iAno % 100 != 0) || (iAno % 400 == 0)));
        }

        #endregion

        #region Janela sem botão Fechar e minimizar mostra a área de trabalho

        /// <summary>
        /// Keeps all base creation parameters and ORs the 0x200 bit into the window class style
        /// before the window is created.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams obCreateParams = base.CreateParams;

                obCreateParams.ClassStyle = obCreateParams.ClassStyle | 0x200;

                return obCreateParams;
            }
        }

        /// <summary>
        /// A minimize system command is answered by Publicas.objAUX.MostrarDesktop and is not
        /// passed to the base, so the form itself is never minimized; every other message goes
        /// through normally.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            const int WM_SYSCOMMAND = 0x0112;
            const int SC_MINIMIZE = 0xF020;

            if (m.Msg == WM_SYSCOMMAND)
            {
                if (m.WParam.ToInt32() == SC_MINIMIZE)
                {
                    Publicas.objAUX.MostrarDesktop();
                    return;
                }
            }
            base.WndProc(ref m);
        }

        #endregion

        #region Controles

        /// <summary>
        /// Applies a control state by code. 0 and 1 switch all action buttons off or on together
        /// and leave inputs and grid alone; 10 is input mode and 11 is result mode. Any other value
        /// changes nothing.
        /// </summary>
        private void Habilitar(int iEnabled)
        {
            switch (iEnabled)
            {
                case 0:
                case 1:
                    F9Button.Enabled =              (iEnabled == 1);
                    bt_Cancelar.Enabled =           F9Button.Enabled;
                    bt_marcar.Enabled =             F9Button.Enabled;
                    bt_todos.Enabled =              F9Button.Enabled;
                    F12Button.Enabled =             F9Button.Enabled;
                    F4button.Enabled =              F9Button.Enabled;
                    Boletobutton.Enabled =          F9Button.Enabled;
                    Unificarbutton.Enabled =        F9Button.Enabled;

                    break;

                // Input mode: F9 on, every other action button off, client, dates and radios on,
                // grid off. F4button is not touched here and keeps its state.
                case 10:
                    F9Button.Enabled =              (iEnabled == 10);
                    bt_Cancelar.Enabled =           !F9Button.Enabled;
                    bt_marcar.Enabled =             bt_Cancelar.Enabled;
                    bt_todos.Enabled =              bt_Cancelar.Enabled;
                    F12Button.Enabled =             bt_Cancelar.Enabled;                    
                    Boletobutton.Enabled =          bt_Cancelar.Enabled;
                    Unificarbutton.Enabled =        bt_Cancelar.Enabled;

                    tb_cliente.Enabled =            !bt_Cancelar.Enabled;
                    tEditDataDe.Enabled =           tb_cliente.Enabled;
                    tEditDataAte.Enabled =          tb_cliente.Enabled;
                    rb_Emiss.Enabled =              tb_cliente.Enabled;
                    rb_Venc.Enabled =               tb_cliente.Enabled;
                    dtGrid.Enabled =                !tb_cliente.Enabled;
                    break;
                // Result mode: every action button except F4button on, client, dates and radios
                // off so the query cannot change under a loaded grid, grid on.
                case 11:
                    F9Button.Enabled =              true;
                    bt_Cancelar.Enabled =           F9Button.Enabled;
                    bt_marcar.Enabled =             bt_Cancelar.Enabled;
                    bt_todos.Enabled =              bt_Cancelar.Enabled;
                    F12Button.Enabled =             bt_Cancelar.Enabled;
                    Boletobutton.Enabled =          bt_Cancelar.Enabled;
                    Unificarbutton.Enabled =        bt_Cancelar.Enabled;

                    tb_cliente.Enabled =            !bt_Cancelar.Enabled;
                    tEditDataDe.Enabled =           tb_cliente.Enabled;
                    tEditDataAte.Enabled =          tb_cliente.Enabled;
                    rb_Emiss.Enabled =              tb_cliente.Enabled;
                    rb_Venc.Enabled =               tb_cliente.Enabled;
                    dtGrid.Enabled =                !tb_cliente.Enabled;

                    break;
            }
        }

        /// <summary>
        /// KeyPreview lets the form see keys before the focused control. Enter moves focus or runs
        /// the client and date steps; function keys call the button handlers, each of which except
        /// F9Button_Click checks its own Enabled, so keys do not bypass disabled buttons.
        /// </summary>
        private void FormGerar_KeyDown(object sender, KeyEventArgs e)
        {          
            switch (e.KeyData)
            {
                case Keys.Enter:
                    bool bAux = false;
                    // In the combo, start date and radios, Enter acts like Tab through
                    // SelectNextControl.
                    if (comboBoxBancoConta.Focused || tEditDataDe.Focused)
                        bAux = true;
                    else if (tEditDataAte.Focused)
                    {
                        // Enter in the end-date box runs the query; focus moves to the grid only
                        // when titles were loaded.
                        if (tb_Ate_Enter())
                            dtGrid.Focus();
                        e.Handled = true;
                    }
                    else if (tb_cliente.Focused)
                    {
                        // After the client step, focus stays in the box until a client or the
                        // all-titles mode is chosen.
                        tb_cliente_Enter();
                        if (string.IsNullOrEmpty(sCodigo) && !bTodosTitulos)
                            tb_cliente.Focus();
                        else
                        {
                            e.Handled = true;
                            e.SuppressKeyPress = true;
                            Auxiliares.Auxiliar.TabWindows();
                        }
                    }
                    else if (rb_Emiss.Focused)
                        bAux = true;
                    else if (rb_Venc.Focused)
                        bAux = true;

                    if (bAux)
                    {
                        e.Handled = true;
                        e.SuppressKeyPress = true;
                        this.SelectNextControl(ActiveControl, true, true, true, true);
                    }
                    break;
                case Keys.F2: //Unificar Titulos
                    Unificarbutton_Click(Unificarbutton, new EventArgs());
                    break;
                case Keys.F3: // Gerar Boleto Comum
                    Boletobutton_Click(Boletobutton, new EventArgs());
                    break;
                case Keys.F4: // Alterar Dados Bancários
                    F4button_Click(F4button, new EventArgs());
                    break;
                case Keys.F5: // Marca/Desmarca Linha Selecionada
                    bt_marcar_Click(sender, e);                    
                    break;
                case Keys.F6: // Marca todas Linhas do GridView
                    bt_todos_Click(sender, e);
                    break;
                
                case Keys.F8:
                    bt_Cancelar_Click(sender, e);
                    break;
                case Keys.F9: // Fecha o Form
                    F9Button_Click(sender, e);
                    break;
                case Keys.F12:
                    F12Button_Click(sender, e);
                    break;
            }
        }

        /// <summary>
        /// Marks the release of Enter, F4, F9 and F12 handled so it goes no further to the focused
        /// control.
        /// </summary>
        private void FormGerar_KeyUp(object sender, KeyEventArgs e)
        {
            switch (e.KeyData)
            {
                case Keys.Enter:
                case Keys.F4:
                case Keys.F9:
                case Keys.F12:
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    break;                   
            }
        }

        /// <summary>
        /// Closes the form only after confirmation.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show("Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                this.Close();
        }

        /// <summary>
        /// Generates a remittance for the checked rows and reloads. Habilitar(0) switches all
        /// action buttons off while Confirmar runs, so a repeated press is ignored; the saved dates
        /// are restored and tb_Ate_Enter requeries, so the grid shows the updated remittance
        /// status; Habilitar(1) switches the buttons back on.
        /// </summary>
        private void F12Button_Click(object sender, EventArgs e)
        {
            if (F12Button.Enabled)
            {
                Habilitar(0);

                Confirmar();
                if (_sDtDe != String.Empty)
                    tEditDataDe.Text = _sDtDe;
                if (_sDtAte != String.Empty)
                    tEditDataAte.Text = _sDtAte;
                
                tb_Ate_Enter();

                Habilitar(1); 
            }
        }
        #endregion

        // monta grid dos títulos
        #region montaGrid
        private void montaGrid()
        {
            try
            {
                // On reload the old binding, rows and columns, including the checkbox column, are
                // removed before rebinding.
                if (dtGrid.DataSource != null)
                {
                    dtGrid.DataSource = null;
                    dtGrid.Rows.Clear();
                    dtGrid.Columns.Clear();
                    dtGrid.Refresh();
                }

                #region Atribuições GridView

                dtGrid.RowHeadersVisible = false;

                // Binding generates one column per field of dtTitulo; the layout below depends on
                // those field names.
                dtGrid.DataSource = dtTitulo;
                
                // These names must match the aliases returned by SelectTitulo; a missing one
                // throws and is reported by the catch below. The column names are written in the
                // aliases' case, since a column lookup by name may match case exactly.
                dtGrid.Columns["CODIGO"].Visible = false;
                dtGrid.Columns["EMISSAO"].Visible = false;
                dtGrid.Columns["CNPJ_CPF"].Visible = false;
                dtGrid.Columns["TELEFONE"].Visible = false;
                dtGrid.Columns["TIPO"].Visible = false;
                dtGrid.Columns["endereco"].Visible = false;
                dtGrid.Columns["BAIRRO"].Visible = false;
                dtGrid.Columns["CEP"].Visible = false;
                dtGrid.Columns["CIDADE"].Visible = false;
                dtGrid.Columns["ESTADO"].Visible = false;
                dtGrid.Columns["NRO_PARATU"].Visible = false;
                dtGrid.Columns["DESCONTO"].Visible = false;
                dtGrid.Columns["JUROS"].Visible = false;
                dtGrid.Columns["vlr_pagamento"].Visible = false;
                dtGrid.Columns["nro_imovel"].Visible = false;
                dtGrid.Columns["JUROS_DIA"].Visible = false;

                // The same sel instance is added on every load; the Columns.Clear above removes it
                // from the grid first.
                sel.HeaderText = "S";
                sel.Name = "seleciona";
                sel.DisplayIndex = 0;
                sel.Width = 30;
                sel.TrueValue = true;
                sel.FalseValue = false;
                sel.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                sel.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                // The checkbox column is unbound, so each cell starts empty and its
                // EditedFormattedValue reads as false until checked.
                dtGrid.Columns.Add(sel);
                dtGrid.Columns["seleciona"].Width = sel.Width;
                dtGrid.Columns["seleciona"].DisplayIndex = 0;
                
                // Visible columns are placed left to right as S, Loja, Nome, Título, Valor,
                // Vencimento, Remessa and Boleto by DisplayIndex 0 to 7.
                dtGrid.Columns["loja"].HeaderText = "Loja";
                dtGrid.Columns["loja"].Width = 60;
                dtGrid.Columns["loja"].DisplayIndex = 1;
                dtGrid.Columns["loja"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["loja"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dtGrid.Columns["nome"].HeaderText = "Nome";
                dtGrid.Columns["nome"].Width = 220;
                dtGrid.Columns["nome"].DisplayIndex = 2;
                dtGrid.Columns["nome"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["nome"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dtGrid.Columns["titulo"].HeaderText = "Título";
                dtGrid.Columns["titulo"].Width = 90;
                dtGrid.Columns["titulo"].DisplayIndex = 3;
                dtGrid.Columns["titulo"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["titulo"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;

                dtGrid.Columns["vlr_titulo"].HeaderText = "Valor";
                dtGrid.Columns["vlr_titulo"].Width = 100;
                dtGrid.Columns["vlr_titulo"].DisplayIndex = 4;
                // "N2" shows two decimals with group separators in the current culture.
                dtGrid.Columns["vlr_titulo"].DefaultCellStyle.Format = "N2";
                dtGrid.Columns["vlr_titulo"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["vlr_titulo"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;

                dtGrid.Columns["vencimento"].HeaderText = "Vencimento";
                dtGrid.Columns["vencimento"].Width = 100;
                dtGrid.Columns["vencimento"].DisplayIndex = 5;
                dtGrid.Columns["vencimento"].DefaultCellStyle.Format = "dd/MM/yyyy";
                dtGrid.Columns["vencimento"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["vencimento"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                dtGrid.Columns["REMESSA"].HeaderText = "Remessa";
                dtGrid.Columns["REMESSA"].Width = 70;
                dtGrid.Columns["REMESSA"].DisplayIndex = 6;
                dtGrid.Columns["REMESSA"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["REMESSA"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                
                dtGrid.Columns["BOLETO"].HeaderText = "Boleto";
                dtGrid.Columns["BOLETO"].Width = 70;
                dtGrid.Columns["BOLETO"].DisplayIndex = 7;
                dtGrid.Columns["BOLETO"].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                dtGrid.Columns["BOLETO"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
                #endregion

            }
            catch 
            {
                MessageBox.Show("Não foi Possivel exibir Títulos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        #endregion
        
        #region Confirmar
        
        /// <summary>
        /// Builds a remittance for the checked rows of the chosen account, then marks those titles
        /// in the database. The first pass asks again for titles already sent, the bank and account
        /// come from the combo, and clsCobranca.GerarRemessa writes the remittance. Only when it
        /// returns true are the updates and re-send logs written.
        /// </summary>
        private void Confirmar()
        {
            clsCobranca.Bancos banco;
            int iBanco, iConta;
            StringBuilder sbExecuta = new StringBuilder();
            DataTable dtTituBoleRem = new DataTable();
            bool bAux = false;
            Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);

            try
            {
                // First pass: a checked row whose REMESSA text is not empty needs explicit
                // confirmation; answering No unchecks that row.
                foreach (DataGridViewRow dgRow in dtGrid.Rows)
                {
                    if ((bool)dgRow.Cells["seleciona"].EditedFormattedValue == true)
                    {
                        if (dgRow.Cells["REMESSA"].Value.ToString().Trim() != "")
                        {
                            if (MessageBox.Show(this, "Titulo " + dgRow.Cells["TITULO"].Value.ToString() + " - "
                                        + dgRow.Cells["Nome"].Value.ToString().Trim()
                                        + " R$ " + dgRow.Cells["vlr_pagamento"].Value.ToString().Trim()
                                        + " consta como " + dgRow.Cells["REMESSA"].Value.ToString().Trim()
                                        + ", A Geração Pode Causar DUPLICIDADE na Banco, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                                bAux = true;
                            else
                                bAux = false;
                        }
                        else
                            bAux = true;
                        dgRow.Cells["seleciona"].Value = bAux;
                    }
                }


                // After the first pass, at least one row must still be checked.
                DataGridViewRow dgRowAux = dtGrid.Rows.Cast<DataGridViewRow>().FirstOrDefault(r =>
                                                       r.Cells["seleciona"].EditedFormattedValue.Equals(true));

                if (dtGrid.Rows == null || dtGrid.Rows.Count < 1 || dgRowAux == null)
                    MessageBox.Show("É Necessário Selecionar Título !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                else
                {
                    Auxiliares.Auxiliar.IniciaShow(ref fMsg, "Aguarde...", this, 0, false);

                    //Localiza Banco e Conta
                    iBanco = -1;
                    iConta = -1;
                    // GetIndexBancoConta shows its own message on failure; returning here still
                    // runs the finally block that closes the alert.
                    if (!GetIndexBancoConta(ref iBanco, ref iConta))
                        return;
                    
                    // No is the default button, so pressing Enter on this confirmation cancels the
                    // generation.
                    if (MessageBox.Show("Gerar Remessa para:\n" +
                                        "Banco: " + oCobranca.oCadastroBanco.oDadosBanco[iBanco].sDscBanco + "\n" +
                                        "Agência: " + oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sAgencia + "\n" +
                                        "Conta: " + oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sConta + "\n" +
                                        "Carteira: " + oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sCdCar,
                                        "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.No)
                        return;

                    try
                    {
                        // Maps the bank code to an enum member named "bco" plus the code; for code
                        // "123" it looks for bco123, and when no member matches, bcoCNAB240 is
                        // used.
                        banco = clsEnum.ToEnumFromString<clsCobranca.Bancos>("bco" + oCobranca.oCadastroBanco.oDadosBanco[iBanco].sCodBanco);
                    }
                    catch (Exception)
                    {
                        banco = clsCobranca.Bancos.bcoCNAB240;
                    }

                    // GerarRemessa receives the grid itself and reads the checked rows from it.
                    if (oCobranca.GerarRemessa(banco, iBanco, iConta, dtGrid))
                    {
                        // Columns are untyped, so each value is stored as text and converted again
                        // when the updates are built.
                        dtTituBoleRem.Columns.Add("NRO_TITULO_FINANCEIRO");
                        dtTituBoleRem.Columns.Add("DTA_VENCIMENTO");
                        dtTituBoleRem.Columns.Add("VLR_TITULO");

                        foreach (DataGridViewRow dgRow in dtGrid.Rows)
                        {
                            if ((bool)dgRow.Cells["seleciona"].EditedFormattedValue == true)
                            {
                                // The due date is formatted by DToST without slashes, and the
                                // amount comes from vlr_pagamento, not from vlr_titulo.
                                dtTituBoleRem.Rows.Add(new object[] { dgRow.Cells["TITULO"].Value.ToString(),
                                                                      Publicas.objDATA.DToST((DateTime)dgRow.Cells["vencimento"].Value, false).Replace("/",""),
                                                                      dgRow.Cells["vlr_pagamento"].Value.ToString().Trim()
                                                                    }
                                );

                                // A title sent again is recorded through Registra_Ocor with the
                                // billing date, store code, "A", client code and user.
                                if (dgRow.Cells["REMESSA"].Value.ToString().Trim() != "")
                                {
                                    Conexao.Util.Registra_Ocor(
                                        "Titulo " + dgRow.Cells["TITULO"].Value.ToString() + " - "
                                        + dgRow.Cells["Nome"].Value.ToString().Trim()
                                        + " R$ " + dgRow.Cells["vlr_pagamento"].Value.ToString().Trim()
                                        + " Vencimento " + Publicas.objDATA.DToST((DateTime)dgRow.Cells["vencimento"].Value, false).Replace("/", "")
                                        + " Gerado Remessa Novamente!",
                                        _oData.DToS(DateTime.Parse(Publicas.drEmpresa["DTA_FATURAMENTO"].ToString())),
                                        ProPublicas.sCodLoja,
                                        "A",
                                        dgRow.Cells["CODIGO"].Value.ToString().Trim(),
                                        ProPublicas.sUser);
                                    }

                            }
                        }

                        if (dtTituBoleRem.Rows.Count > 0)
                        {
                            sbExecuta = new StringBuilder();
                            // One UpdateTituloBolRem statement per title with "E" as the
                            // remittance argument and "" for the boleto argument; all of them run
                            // as one batch.
                            for (int i = 0; i < dtTituBoleRem.Rows.Count; i++)
                            {
                                sbExecuta.AppendLine(CommandCobranca.UpdateTituloBolRem(dtTituBoleRem.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString(),
                                                                                        dtTituBoleRem.Rows[i]["DTA_VENCIMENTO"].ToString(),
                                                                                        Convert.ToDecimal(dtTituBoleRem.Rows[i]["VLR_TITULO"].ToString()),
                                                                                        "E",
                                                                                        ""));
                            }

                            if (sbExecuta.ToString() != "")
                            {
                                oCommand.Connection = GenericCommand.GenericConnection;
                                oCommand.CommandText = sbExecuta.ToString();
                                oAdo.GenericExecSqlNonQuery(oCommand, false, false, true, true);
                            }
                        }
                    }
                }                    
            }
            catch (Exception ex)
            {
                MessageBox.Show("Confirmar \n" + ex.Message, "Atenção !", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                Auxiliares.Auxiliar.FechaShowAndNull(ref fMsg);
            }
        }
        #endregion

        #region PreencherCombo
        /// <summary>
        /// Adds one entry per account of each bank as "code - name  (AG: agency / Conta: account /
        /// Carteira: wallet)", each part padded to a fixed width so the columns line up in the
        /// Courier New list.
        /// </summary>
        private void PreencherCombo()
        {
            comboBoxBancoConta.Items.Clear();
            foreach (Cobranca.CadastroBanco.DadosBanco oBanco in oCobranca.oCadastroBanco.oDadosBanco)
                foreach(Cobranca.CadastroBanco.DadosConta oConta in oBanco.oDadosConta)
                    comboBoxBancoConta.Items.Add(oBanco.sCodBanco.PadRight(4) + " - " + oBanco.sDscBanco.PadRight(20) + "  (AG: " + oConta.sAgencia.PadRight(10) + " / Conta: "+ oConta.sConta.PadRight(15) + " / Carteira: " + oConta.sCdCar + ")");

            comboBoxBancoConta.SelectedIndex = 0;
        }

        /// <summary>
        /// Turns the combo text back into a bank index and an account index of
        /// oCobranca.oCadastroBanco. The text is cut with Publicas.objSTR.RetString around "(",
        /// "/", ")" and " - ", and the "AG:", "Conta:" and "Carteira:" labels are removed. Returns
        /// false after showing a message when nothing matches or parsing throws.
        /// </summary>
        bool GetIndexBancoConta(ref int iPosBanco, ref int iPosConta)
        {
            string sCodBanco, 
                   sNroCarteira, 
                   sNroAgencia, 
                   sNroConta;
            bool bRetorno = true;
            try
            {
                // Both indices start at -1, so callers never receive indices from an earlier call.
                iPosBanco = -1; iPosConta = -1;

                sCodBanco = comboBoxBancoConta.Text;
                sNroAgencia = Publicas.objSTR.RetString(sCodBanco, "(", 2).Replace(")", "");
                sNroConta = Publicas.objSTR.RetString(sNroAgencia, "/", 2).Replace("Conta:", "").Trim();
                sNroCarteira = Publicas.objSTR.RetString(sNroAgencia, "/", 3).Replace("Carteira:", "").Trim();
                // Trimming removes the PadRight spaces added by PreencherCombo, so the stored
                // agency, account and wallet values must have no surrounding spaces to match.
                sNroAgencia = Publicas.objSTR.RetString(sNroAgencia, "/", 1).Replace("AG:", "").Trim();

                sCodBanco = Publicas.objSTR.RetString(sCodBanco, ")", 1);
                sCodBanco = Publicas.objSTR.RetString(sCodBanco, " - ", 1).Trim();

                // The bank is matched on sBanco while PreencherCombo wrote sCodBanco; both must
                // hold the same text for a match.
                iPosBanco = oCobranca.oCadastroBanco.oDadosBanco.FindIndex(oItem => oItem.sBanco == sCodBanco);

                if (iPosBanco > -1)
                {
                    iPosConta = oCobranca.oCadastroBanco.oDadosBanco[iPosBanco].oDadosConta.FindIndex(oItem => oItem.sCdCar == sNroCarteira
                                                                                                       && oItem.sAgencia == sNroAgencia
                                                                                                       && oItem.sConta == sNroConta);
                    if (iPosConta < 0)
                    {
                        MessageBox.Show(this, "Conta do Banco não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        bRetorno = false;
                    }
                }
                else
                {
                    MessageBox.Show("Banco não Localizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    bRetorno = false;
                }
            }
            catch (Exception ex)
            {
                bRetorno = false;
                MessageBox.Show("GetIndexBancoConta: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

            return bRetorno;
        }
        #endregion

        #region EventosControles
        /// <summary>
        /// Shared by both radio buttons; the label follows whichever filter is checked.
        /// </summary>
        private void rb_Venc_CheckedChanged(object sender, EventArgs e)
        {
            if (rb_Venc.Checked == true) lbl_periodo.Text = "Vencimento";
            else lbl_periodo.Text = "Emissão";
        }

        /// <summary>
        /// After confirmation, returns to input mode: the grid is cleared, the client box and start
        /// date emptied, the end date reset to the billing date and the saved range and check count
        /// cleared. sCodigo and _drCliente are not reset here.
        /// </summary>
        private void bt_Cancelar_Click(object sender, EventArgs e)
        {
            if (bt_Cancelar.Enabled && MessageBox.Show("Abandonar Títulos Selecionados ?", "Atenção", MessageBoxButtons.YesNo,
                                                       MessageBoxIcon.Question) == DialogResult.Yes)
            {
                if (dtGrid.DataSource != null)
                {
                    dtGrid.DataSource = null;
                    dtGrid.Rows.Clear();
                    dtGrid.Columns.Clear();
                    dtGrid.Refresh();
                }
                tb_cliente.Text = "";
                tEditDataDe.Text = "__/__/____";
                tEditDataAte.Text = Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]);
                _sDtDe = String.Empty;
                _sDtAte = String.Empty;
                iCntChk = 0;
                bTodosTitulos = false;

                Habilitar(10);
                // Focus goes back to the account combo, the first field of the input flow.
                comboBoxBancoConta.Select();
            }
        }

        /// <summary>
        /// Toggles the current row's checkbox, keeps iCntChk in step, and moves the current cell
        /// one row down so repeated F5 presses walk the grid; on the last row it stays put.
        /// </summary>
        private void bt_marcar_Click(object sender, EventArgs e)
        {
            if (bt_marcar.Enabled)
            {
                dtGrid.Select();
                int iIndex = dtGrid.CurrentRow.Index;
                if (bool.Parse(dtGrid.Rows[iIndex].Cells["Seleciona"].EditedFormattedValue.ToString()) == false)
                {
                    dtGrid.Rows[iIndex].Cells["Seleciona"].Value = true;
                    iCntChk++;
                }
                else
                {
                    dtGrid.Rows[iIndex].Cells["Seleciona"].Value = false;
                    iCntChk--;
                }

                if (iIndex < (dtGrid.Rows.Count - 1))
                    dtGrid.CurrentCell = dtGrid.Rows[++iIndex].Cells["Seleciona"];
            }
        }
        
        /// <summary>
        /// Toggles all rows. With 5 rows and 3 checked, iCntChk is 3, so the unchecked 2 are
        /// checked and it becomes 5; the next press sees 5 equal to the row count, unchecks every
        /// row and decrements once per row back to 0.
        /// </summary>
        private void bt_todos_Click(object sender, EventArgs e)
        {
            if (bt_todos.Enabled)
            {
                //SE TODOS OS ROWS TA MARCADOS, TIRA A MARCAÇÃO MESMO

                if (dtGrid.Rows.Count == this.iCntChk)
                {
                    //Desmarcar todos
                    foreach (DataGridViewRow Row in dtGrid.Rows)
                    {
                        (Row.Cells["Seleciona"] as DataGridViewCheckBoxCell).Value = false;
                        iCntChk--;
                    }
                }
                else
                {//FOREACH VAI MARCAR SE TIVER DESMARCADO
                    foreach (DataGridViewRow Row in dtGrid.Rows)
                    {
                        if ((bool)Row.Cells["Seleciona"].EditedFormattedValue != true)
                        {
                            (Row.Cells["Seleciona"] as DataGridViewCheckBoxCell).Value = true;
                            iCntChk++;
                        }
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// F4 would open the combo's list; suppressing it here keeps F4 for the form's account-data
        /// action, which KeyPreview already delivered.
        /// </summary>
        private void comboBoxBancoConta_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyData)
            {
                case Keys.F4:
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    break;
            }
        }

        /// <summary>
        /// Opens the account editor for the account chosen in the combo. The button is off while
        /// the dialog is open so the F4 key cannot open a second one, and it is switched back on on
        /// every path, including errors. The combo is not rebuilt afterwards.
        /// </summary>
        private void F4button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F4button.Enabled)
                {
                    F4button.Enabled = false;
                    int iPosBanco = -1, iPosConta = -1;
                    if (GetIndexBancoConta(ref iPosBanco, ref iPosConta))
                    {
                        FormCadBanco oFormCadBanco = new FormCadBanco();
                        // The editor receives the same oCadastroBanco object used by this form,
                        // plus the indices found from the combo.
                        oFormCadBanco._oCadastroBanco = oCobranca.oCadastroBanco;
                        oFormCadBanco._iPosBanco = iPosBanco;
                        oFormCadBanco._iPosConta = iPosConta;

                        oFormCadBanco.ShowDialog(this);
                        oFormCadBanco.Dispose();
                    }
                    F4button.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F4button_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                F4button.Enabled = true;
            }
        }

        /// <summary>
        /// Generates one boleto per checked title for the selected client, marks each generated
        /// title in the database, optionally e-mails the PDFs and reloads the grid. It needs
        /// _drCliente, so it is unavailable in the all-titles mode. The button is off while it runs
        /// and switched back on at every exit.
        /// </summary>
        private void Boletobutton_Click(object sender, EventArgs e)
        {
            #region Gerar Boletos
            try
            {
                if (Boletobutton.Enabled)
                {
                    Boletobutton.Enabled = false;

                    List<ClassBoleto.DadosVerifica> listTitBol = new List<ClassBoleto.DadosVerifica>();

                    SFuncoes oDados = new SFuncoes();
                    ClassBoleto.DadosVerifica auxListTitBol;
                    DataRow drCliente = null;
                    DataTable dtCliete = new DataTable(), dtEmail = new DataTable();

                    ClassBoleto oBoleto = new ClassBoleto();
                    ClassBoleto.DadosBoleto oDadosBanco = new ClassBoleto.DadosBoleto();
                    string sNomArq = "", sResp = "", PathPDF = "", sTipoEmail = "", ssl = "N", sEmail = "";

                    Auxiliares.Data dData = new Data();
                    Exception ex = new Exception();

                    System.Text.StringBuilder sbExecuta = new StringBuilder();
                    FormEmail oFormEmail = new FormEmail();
                    List<string> sArqPath = new List<string>();

                    if (_drCliente != null)
                    {
                        if (dtGrid.RowCount > 0)
                        {
                            // Collects number, emission date, due date and title value of every
                            // checked row into listTitBol.
                            for (int i = 0; i < dtGrid.RowCount; i++)
                            {
                                if (bool.Parse(dtGrid.Rows[i].Cells["Seleciona"].Value.ToString()) == true)
                                {
                                    auxListTitBol = new ClassBoleto.DadosVerifica();

                                    auxListTitBol.sNroTit = dtGrid.Rows[i].Cells["TITULO"].Value.ToString();
                                    auxListTitBol.sDtTit = dData.DToST(Convert.ToDateTime(dtGrid.Rows[i].Cells["EMISSAO"].Value.ToString()), false);
                                    auxListTitBol.sDtaVencimento = dData.DToS(Convert.ToDateTime(dtGrid.Rows[i].Cells["VENCIMENTO"].Value.ToString()));
                                    auxListTitBol.dValor = Convert.ToDecimal(dtGrid.Rows[i].Cells["VLR_TITULO"].Value.ToString());
                                    listTitBol.Add(auxListTitBol);
                                }
                            }

                            if (listTitBol.Count > 0)
                            {
                                // Client data is read by the CODIGO of the first grid row; with a
                                // single client selected, every row belongs to that client. Single
                                // quotes in the code are doubled for the SQL literal.
                                oCommand.CommandText = ComandoTxt.Conferencia();
                                oCommand.CommandText += " \n" +
                                                        "  WHERE" +
                                                        "  TB_CLIENTE.COD_CLIENTE = '" + dtGrid.Rows[0].Cells["CODIGO"].Value.ToString().Replace("'", "''") +
                                                        "' \n";
                                oAdo.GenericReadSql(ref dtCliete, oCommand, "Cliente", ref ex, true);
                                if (dtCliete.Rows.Count > 0)
                                {
                                    drCliente = dtCliete.Rows[0];
                                }

                                if (drCliente != null)
                                {
                                    // Obtém informações do banco
                                    int iBanco = -1, iConta = -1;
                                    // The bank and account come from the combo; on failure the
                                    // button is switched back on before returning.
                                    if (!GetIndexBancoConta(ref iBanco, ref iConta))
                                    {
                                        Boletobutton.Enabled = true;
                                        return;
                                    }

                                    oDadosBanco.sAgencia    = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sAgencia;
                                    oDadosBanco.sCarteira   = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sCodCarteira;
                                    oDadosBanco.sConta      = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sConta;
                                    oDadosBanco.sEndereco   = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sEndereco;
                                    oDadosBanco.sToken      = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sToken;

                                    oDadosBanco.sBanco = oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sBanco;
                                    // For bank code "341" the account digit is appended to the
                                    // bank field after a hyphen.
                                    if (oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sBanco == "341")
                                        oDadosBanco.sBanco += "-" + oCobranca.oCadastroBanco.oDadosBanco[iBanco].oDadosConta[iConta].sDigConta;

                                    // For each title VerificaBoleto creates the boleto; when it
                                    // returns true, the PDF path is kept for e-mail and the title
                                    // is updated with "" for remittance and "S" for boleto.
                                    for (int i = 0; i < listTitBol.Count; i++)
                                    {
                                        oDadosBanco.sSeqFis = listTitBol[i].sNroTit;
                                        sResp = "S";
                                        PathPDF = "";

                                        if (oBoleto.VerificaBoleto(this,
                                                                   listTitBol[i].sNroTit,
                                                                   listTitBol[i].sDtTit,
                                                                   listTitBol[i].dValor,
                                                                   listTitBol[i].sDtaVencimento,
                                                                   ref sResp,                                                                   
                                                                   oDadosBanco,
                                                                   drCliente,
                                                                   ref sNomArq, ref PathPDF))
                                        {
                                            sArqPath.Add(PathPDF);

                                            sbExecuta.AppendLine(CommandCobranca.UpdateTituloBolRem(listTitBol[i].sNroTit,
                                                                                                    listTitBol[i].sDtaVencimento,
                                                                                                    listTitBol[i].dValor,
                                                                                                    "",
                                                                                                    "S"));
                                            if (sbExecuta.ToString() != "")
                                            {
                                                oCommand.CommandText = sbExecuta.ToString();
                                                oAdo.GenericExecSqlNonQuery(oCommand, false, false, true, true);
                                                // Waits one second after each update and brings the
                                                // form back to the front before the next title.
                                                System.Threading.Thread.Sleep(1000);
                                                this.Select();
                                            }
                                        }
                                    }

                                    // E-mail is offered only when the company has address,
                                    // password and SMTP server filled in.
                                    if (Publicas.drEmpresa["DSC_EMAIL"].ToString() != "" &&
                                        Publicas.drEmpresa["PWD_EMAIL"].ToString() != "" &&
                                        Publicas.drEmpresa["SMTP_EMAIL"].ToString() != "")
                                    {
                                        #region E-Mail
                                        oCommand.CommandText = StringConexao.Contato(dtGrid.Rows[0].Cells["CODIGO"].Value.ToString());
                                        // The NOME_CONTATO field of the first contact row is used
                                        // as the destination address; without it no e-mail is
                                        // offered.
                                        if (oAdo.GenericReadSql(ref dtEmail, oCommand, "Email", ref ex, false))
                                        {
                                            if (dtEmail.Rows.Count > 0)
                                            {
                                                if (dtEmail.Rows[0]["NOME_CONTATO"].ToString() != "")
                                                {
                                                    sEmail = dtEmail.Rows[0]["NOME_CONTATO"].ToString();
                                                }
                                                else
                                                    sEmail = "";
                                            }
                                        }

                                        if (sEmail != "" && (MessageBox.Show(this, "Envia Boleto Por Email ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes))
                                        {
                                            // Reads the SSL setting for e-mail into ssl, which
                                            // starts as "N".
                                            ProPublicas.Configuracao(this, "Email", "SSL",
                                                                           ref ssl,
                                                                           ProPublicas.ConfiguracaoEnum.CampoSql,
                                                                           "",
                                                                           ProPublicas.sCodLoja,
                                                                           Auxiliares.Auxiliar.TipoConexao.OracleManagedDataAccess,
                                                                           "R");

                                            sTipoEmail = "Boleto";

                                            // Sends every PDF generated in this run in a single
                                            // call to the client's contact.
                                            ProPublicas.EnvioBoleto(this, oCommand.Connection, sArqPath, dtGrid.Rows[0].Cells["CODIGO"].Value.ToString(), sTipoEmail, ssl, "COB", sEmail);
                                        }
                                        #endregion
                                    }
                                }

                                // The saved range is restored and the query rerun, so the grid
                                // shows the new boleto flags.
                                if (_sDtDe != String.Empty)
                                    tEditDataDe.Text = _sDtDe;
                                if (_sDtAte != String.Empty)
                                    tEditDataAte.Text = _sDtAte;

                                tb_Ate_Enter();
                            }
                        }
                    }
                    else
                        MessageBox.Show(this, "Para Geração de Boleto Selecionar um Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Boletobutton.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro BoletoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Boletobutton.Enabled = true;
                // The button is re-enabled after the message is shown.
            }
            #endregion
        }

        /// <summary>
        /// Sums the checked titles and opens FormBoleto to unify them into one boleto, then reloads
        /// the grid unless that dialog was abandoned. It needs _drCliente and switches the button
        /// off while running. Checked values of 100.00, 50.50 and 20.00 give iCont 3 and dValor
        /// 170.50.
        /// </summary>
        private void Unificarbutton_Click(object sender, EventArgs e)
        {
            #region Unificar Títulos
            int iCont = 0;
            decimal dValor = 0;
            FormBoleto oFormBoleto = new FormBoleto();

            try
            {
                if (Unificarbutton.Enabled)
                {
                    Unificarbutton.Enabled = false;

                    if (_drCliente != null)
                    {
                        if (dtGrid.RowCount >= 1)
                        {
                            for (int i = 0; i < dtGrid.RowCount; i++)
                            {
                                if ((bool)dtGrid.Rows[i].Cells["seleciona"].Value == true)
                                {
                                    iCont++;
                                    dValor += Convert.ToDecimal(dtGrid.Rows[i].Cells["VLR_TITULO"].Value.ToString());
                                }
                            }
                        }

                        if (iCont < 1)
                            MessageBox.Show(this, "Título Não Selecionado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        else
                        {
                            // FormBoleto receives the grid itself, the client row and the total of
                            // the checked values.
                            oFormBoleto._dgAux = dtGrid;
                            oFormBoleto._drCliente = this._drCliente;
                            oFormBoleto._dValor = dValor;

                            oFormBoleto.ShowDialog(this);

                            // _bF9 false means the unification was not abandoned in FormBoleto.
                            if (!oFormBoleto._bF9)
                            {
                                // When filtering by due date and the new due date is after the
                                // saved end date, the end date is extended so the unified title
                                // still falls inside the reloaded range.
                                if (rb_Venc.Checked && _sDtAte != String.Empty && _oData.CToD(_sDtAte) < _oData.CToD(oFormBoleto._sDtVenc))
                                    _sDtAte = oFormBoleto._sDtVenc;
                                
                                if (_sDtDe != String.Empty)
                                    tEditDataDe.Text = _sDtDe;
                                if (_sDtAte != String.Empty)
                                    tEditDataAte.Text = _sDtAte;

                                tb_Ate_Enter();
                            }
                            oFormBoleto.Dispose();
                        }
                    }
                    else
                        MessageBox.Show(this, "Para Unificar Título Necessário Selecionar um Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    Unificarbutton.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                Unificarbutton.Enabled = true;
            }
            #endregion
        }
    }
}
