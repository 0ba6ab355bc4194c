/*
 * Shows a grid of products picked in a selection dialog, lets the user type a new "$ Custo" per
 * row and see profitability recomputed, mark rows, and then either save the typed costs (F12) or
 * re-initialise the cost of the marked products in one of three ways (F2). Load opens the
 * connection, runs the selection dialog and calls sisDbAdm('s'), which builds the query with
 * dbAdm.montaSelect and montaWhere and reads it twice: once into the bound _dtGrid and once into
 * _dtBanco, the untouched copy that F12 compares against. montaGrid then lays out the columns and
 * adds the unbound "Seleciona" checkbox column, and mudaLinha copies hidden fields of the current
 * row into the header text boxes. State shared between handlers includes iCntChk (marked-row
 * count), _bSel and _iPosicao (cost typing), sbUpdate (quoted product codes read by sisDbAdm('u'))
 * and cCaseQuery (which sisDbAdm branch runs). Function keys reach the same handlers as the
 * buttons through the form's KeyUp.
 */
using System;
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
        #region "Construct"
        /// <summary>
        /// Any failure while building the controls is reported in a message box instead of
        /// propagating, so the caller still receives a form instance.
        /// </summary>
        public frm_rent()
        {
            try
            {
                InitializeComponent();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro frm_rent", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        #endregion

        #region "Destroy"
        private void frm_rent_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // Releases the connection that VerDadosInicial placed in objConn during Load;
                // objConn is passed by reference as the call requires.
                _ado.GenericDisconnect(ref objConn);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro frm_rent_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        #endregion

        private void frm_rent_Load(object sender, EventArgs e)
        {
            try
            {
                // The wait alert is shown before the connection check; the explicit Refresh calls
                // make it paint, because the UI thread stays busy until Load returns.
                oMsg.lblMSG.Text = "Aguarde...";
                oMsg.Show(this);
                oMsg.Refresh();
                oMsg.lblMSG.Refresh();

                // 's' selects the reading branch of sisDbAdm; ReiniciaNormal later changes this
                // field to 'u'.
                cCaseQuery = 's';// carrega a consulta
                // Passed by reference, so VerDadosInicial can change it; montaWhere later chooses
                // between the filtered query and the plain store query based on its final value.
                bVer = true;
                if (ProPublicas.VerDadosInicial(this, ref strDados, ref objConn,
                                              false, false, ref ProPublicas.sCodLoja, ref bVer,
                                                false, false, Auxiliar.TipoConexao.Matricial, false))
                {
                    // On success the store code is in ProPublicas.sCodLoja and the connection in
                    // objConn; the store code is copied here for the configuration reads in
                    // ReiniciaData.
                    sCodLoja = ProPublicas.sCodLoja;

                    // Hands objConn to GenericCommand as a static connection; sisDbAdm also sets
                    // it on _oComand before each command.
                    GenericCommand.GenericConnection = objConn;
                    frmSel001.sTipo = "R";
                    // The alert is closed before the modal selection dialog opens, so it does not
                    // stay over the dialog.
                    Auxiliar.FechaShow(ref oMsg);
                    frmSel001.ShowDialog(this);
                    // Sair set by the selection dialog means the user left without choosing; the
                    // form closes in the else branch below.
                    if (!frmSel001.Sair)
                    {
                        oSel = frmSel001.oSelecionado;
                        // An empty or null status becomes "A", the same value the fallback clause
                        // in montaWhere uses for STATUS_PRODUTO.
                        if ((oSel.sStatus == null) || (oSel.sStatus == string.Empty))
                        {
                            oSel.sStatus = "A";
                        }
                        if ((oSel.sAtributo1 == "") && (oSel.sAtributo2 == "") && (oSel.sDataprecoate == "") && (oSel.sDataprecode == "") &&
                             (oSel.sDescricaoate == "") && (oSel.sDescricaode == "") && (oSel.sFabricante == "") && (oSel.sGrupo == "") && (oSel.sKit == "") &&
                             (oSel.sLinha == "") && (oSel.sStatus == "") && (oSel.sSubstancia == "") && (oSel.sTipo == ""))
                        {
                            MessageBox.Show(this, "Nenhum filtro foi selecionado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            this.Close();
                        }
                        else
                        {
                            // _bSel true makes the first digit typed into a "$ Custo" cell replace
                            // the old value instead of extending it (see rent_dataGrid_KeyPress).
                            _bSel = true;
                            string sValue = "S";
                            // Reads the "Coluna Imposto" setting with "S" as the value passed in;
                            // any value other than S or s, compared case-insensitively, turns
                            // _bImposto off and makes montaGrid show the "Rentab2" columns instead
                            // of the tax-based ones.
                            ProPublicas.Configuracao(this, "Rentabilidade", "Coluna Imposto", ref sValue, Almevik.ProPublicas.ConfiguracaoEnum.Variavel, string.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Matricial, "R");
                            _bImposto = sValue.ToUpper() == "S";

                            // Caret position for the next typed digit in a cost cell; it advances
                            // once per key in rent_dataGrid_KeyPress.
                            _iPosicao = 0;
                            sisDbAdm(cCaseQuery);
                        }
                    }
                    else
                    {
                        this.Close();
                    }
                }
                else
                {
                    Auxiliar.FechaShow(ref oMsg);
                    // Reached when VerDadosInicial returns false; the form closes without reading
                    // anything.
                    MessageBox.Show(this, "Falha na Comunicação com Formulário de seleção");
                    Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro frm_rent_Load", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Every column is addressed by name, so the query from dbAdm.montaSelect must return all
        /// of them; a missing name gives a null column and the resulting exception is shown by the
        /// catch below.
        /// </summary>
        private void montaGrid()
        {
            try
            {
                rent_dataGrid.DataSource = _dtGrid;
                // Aponta Apenas o que precisa aparecer
                rent_dataGrid.Columns["$ Compra"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["Margem"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["$ Venda"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["$ Custo"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["$ Rentab."].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["% Rentab."].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                rent_dataGrid.Columns["$ Imposto"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;

                rent_dataGrid.Columns["Produto"].Width = 160;
                rent_dataGrid.Columns["$ Compra"].Width = 80;
                rent_dataGrid.Columns["Margem"].Width = 80;
                rent_dataGrid.Columns["$ Venda"].Width = 80;
                rent_dataGrid.Columns["$ Custo"].Width = 80;
                rent_dataGrid.Columns["$ Rentab."].Width = 85;
                rent_dataGrid.Columns["% Rentab."].Width = 85;
                rent_dataGrid.Columns["$ Imposto"].Width = 70;

                // DisplayIndex only changes visual order; code elsewhere still addresses columns
                // by name. "Seleciona" is moved to the last position at the end of this method.
                rent_dataGrid.Columns["Produto"].DisplayIndex = 1;
                rent_dataGrid.Columns["$ Compra"].DisplayIndex = 2;
                rent_dataGrid.Columns["Margem"].DisplayIndex = 3;
                rent_dataGrid.Columns["$ Venda"].DisplayIndex = 4;
                rent_dataGrid.Columns["$ Custo"].DisplayIndex = 5;
                rent_dataGrid.Columns["$ Imposto"].DisplayIndex = 6;
                rent_dataGrid.Columns["$ Rentab."].DisplayIndex = 7;
                rent_dataGrid.Columns["% Rentab."].DisplayIndex = 8;

                // Hidden columns still carry data: mudaLinha reads the dates, curves and supplier,
                // CalculaRentabilidade reads VALOR_VENDA, and F12 and ReiniciaData read
                // COD_PRODUTO, COD_LOJA and QTA_EMBALAGEM.
                rent_dataGrid.Columns["COD_PRODUTO"].Visible = false;
                rent_dataGrid.Columns["COD_LOJA"].Visible = false;
                rent_dataGrid.Columns["VALOR_DESCONTO_1"].Visible = false;
                rent_dataGrid.Columns["CURVA_ABCV"].Visible = false;
                rent_dataGrid.Columns["CURVA_ABCQ"].Visible = false;
                rent_dataGrid.Columns["CURVA_RANKV"].Visible = false;
                rent_dataGrid.Columns["CURVA_RANKQ"].Visible = false;
                rent_dataGrid.Columns["DTA_ULTIMA_COMPRA"].Visible = false;
                rent_dataGrid.Columns["DSC_FANTASIA"].Visible = false;
                rent_dataGrid.Columns["QTA_EMBALAGEM"].Visible = false;
                rent_dataGrid.Columns["DTA_ULTIMA_VENDA"].Visible = false;
                rent_dataGrid.Columns["VALOR_VENDA"].Visible = false;
                rent_dataGrid.Columns["$ Rentab2."].Visible = false;
                rent_dataGrid.Columns["% Rentab2."].Visible = false;

                // Without the tax column, the two "Rentab2" columns take the places of the hidden
                // ones and get the same header texts, so the grid looks alike; Produto is widened
                // to 230 to use the freed space.
                if (!_bImposto)
                {
                    rent_dataGrid.Columns["$ Imposto"].Visible = false;
                    rent_dataGrid.Columns["$ Rentab."].Visible = false;
                    rent_dataGrid.Columns["% Rentab."].Visible = false;


                    rent_dataGrid.Columns["$ Rentab2."].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    rent_dataGrid.Columns["$ Rentab2."].Width = 85;
                    rent_dataGrid.Columns["$ Rentab2."].Visible = true;
                    rent_dataGrid.Columns["$ Rentab2."].HeaderText = "$ Rentab.";
                    rent_dataGrid.Columns["% Rentab2."].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;
                    rent_dataGrid.Columns["% Rentab2."].Width = 85;
                    rent_dataGrid.Columns["% Rentab2."].Visible = true;
                    rent_dataGrid.Columns["% Rentab2."].HeaderText = "% Rentab.";

                    rent_dataGrid.Columns["$ Rentab2."].DisplayIndex = 6;
                    rent_dataGrid.Columns["% Rentab2."].DisplayIndex = 7;
                    rent_dataGrid.Columns["Produto"].Width = 230;
                }
                // sel is a single field instance reused on every reload, for example after F12
                // triggers sisDbAdm('s').
                sel.HeaderText = "S";
                sel.Name = "Seleciona";
                sel.Width = 10;
                // With bool true/false values, Convert.ToBoolean on Value and bool.Parse on
                // EditedFormattedValue both work for these cells.
                sel.TrueValue = true;
                sel.FalseValue = false;
                sel.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter;

                // A column object can belong to only one grid and cannot be added twice, so it is
                // removed first when montaGrid runs again; removing and re-adding it clears all
                // marks.
                if (rent_dataGrid.Columns.IndexOf(sel) >= 0)
                {
                    rent_dataGrid.Columns.Remove(sel);
                }
                // The checkbox column is unbound: its values exist only in the grid, not in
                // _dtGrid or _dtBanco.
                rent_dataGrid.Columns.Add(sel);

                rent_dataGrid.Columns["Seleciona"].Width = 30;
                // With Count - 1 as display index the checkbox column is shown rightmost.
                rent_dataGrid.Columns["Seleciona"].DisplayIndex = (rent_dataGrid.Columns.Count - 1);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro montaGrid", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Returns the full SQL text (select plus filter), which is also kept in the sWhere field.
        /// </summary>
        public string montaWhere(StringBuilder sqlQuery)
        {
            try
            {
                // Single quotes are doubled so a store code cannot close the SQL literal early;
                // for example O'B becomes O''B.
                string sLoja = (ProPublicas.sCodLoja ?? string.Empty).Replace("'", "''");
                // The store condition starts with AND, so this path relies on RetornaSelecao
                // leaving the text with a WHERE clause already in place, built from the oSel
                // filters chosen in the dialog.
                if (bVer)
                {
                    sWhere = sqlQuery.ToString();
                    StringConexao.RetornaSelecao(ref sWhere, oSel, false);
                    sWhere += "\n ";
                    sWhere += " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" + sLoja + "'";
                }
                else
                {
                    // This branch adds to the text already held in sWhere rather than to sqlQuery,
                    // limiting rows to the store and to active ('A') products.
                    sWhere += "\n ";
                    sWhere += " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" + sLoja + "'";
                    sWhere += " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A'";
                }
                return sWhere;
            }
            catch (Exception ex)
            {
                // On failure the caller receives an empty string as command text.
                MessageBox.Show(ex.Message, "Erro montaWhere", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return string.Empty;
            }
        }

        /// <summary>
        /// Called from F2 with false for the "Calculada" option and true for "Ultima Compra"; it
        /// asks for a base date, computes a new cost for each marked row from its purchases, writes
        /// the updates in batches, logs them and closes the form.
        /// </summary>
        private void ReiniciaData(bool bUltima)
        {
            try
            {

                string _sPrd;
                string sDataBase;
                FormData frmData = new FormData();
                DataTable _dtCompras = new DataTable();
                decimal dPmu, qtdEstNegativo, vlrCompraNegativo;
                string sConfig_PMU = string.Empty;
                string _sCFOP = string.Empty;
                StringBuilder sbUpatePMU = new StringBuilder();
                StringBuilder sbLogUpdate = new StringBuilder();

                bool _bInlcn = false;


                sConfig_PMU = string.Empty;
                _sCFOP = string.Empty;
                dPmu = 0;
                sbUpatePMU = new StringBuilder();

                ProPublicas.Configuracao(this, "CUSTO", "Custo Ponderado", ref sConfig_PMU,
                                          ProPublicas.ConfiguracaoEnum.Variavel, string.Empty, sCodLoja, Auxiliar.TipoConexao.Matricial, "R");

                ProPublicas.Configuracao(this, "CUSTO", "CFOP Bonificado", ref _sCFOP, ProPublicas.ConfiguracaoEnum.Variavel, string.Empty, sCodLoja, Auxiliar.TipoConexao.Matricial, "R");

                frmData.ShowDialog(this);

                // Leaving the date dialog with F9 or with no date ends the method without changes;
                // bt_ini_Click then re-enables its button.
                if (!frmData._bF9 && frmData._sDtData != string.Empty)
                {

                    sDataBase = frmData._sDtData;
                    // The default button is No (Button2), so pressing Enter leaves products with
                    // no purchase in the period untouched; Yes writes AtuEstoque with 0 for them.
                    _bInlcn = MessageBox.Show(this, "Inicializa Quando NÃO Tiver Informação de Compra no Período ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) == DialogResult.Yes;
                    oMsgUpdate = new FrmShowAlert();
                    oMsgUpdate.Show(this);
                    oMsgUpdate.lblMSG.Text = "Aguarde";
                    oMsgUpdate.lblMSG.Refresh();
                    oMsgUpdate.Refresh();

                    // All rows are visited but only marked ones are processed;
                    // Application.DoEvents lets the alert repaint and also processes pending input
                    // while this long loop runs.
                    for (int i = 0; i <= (rent_dataGrid.Rows.Count - 1); i++)
                    {
                        // The counter shown is the zero-based row index.
                        oMsgUpdate.lblMSG.Text = "Verificando Produto " + Convert.ToString(i);
                        oMsgUpdate.lblMSG.Refresh();
                        oMsgUpdate.Refresh();
                        Application.DoEvents();

                        bCell = Convert.ToBoolean(rent_dataGrid.Rows[i].Cells["Seleciona"].Value);
                        if (bCell)
                        {
                            // Adds a separator before each marked product after the first; if the
                            // product then adds nothing to the log, the trailing comma is removed
                            // again below.
                            if (sbLogUpdate.ToString().Trim() != string.Empty)
                            {
                                sbLogUpdate.Append(",");
                            }

                            _sPrd = rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString();
                            // A fresh table per product keeps purchase rows of the previous
                            // product out of this one.
                            _dtCompras = new DataTable();

                            if (!bUltima)
                            {
                                // Calculada path: every purchase since the base date is read, and
                                // each iteration feeds the previous dPmu back into CalcImposto.PMU
                                // together with that purchase's values, so the costs are chained
                                // in the order the query returns them.
                                _oComand.CommandText = classeDb.VerificaCompras(_sPrd, sDataBase, ProPublicas.sCodLoja);
                                if (_ado.GenericReadSql(ref _dtCompras, _oComand, "Compras", ref Ex, true) == true
                                    && _dtCompras.Rows.Count > 0)
                                {
                                    for (int x = 0; x <= (_dtCompras.Rows.Count - 1); x++)
                                    {
                                        oMsgUpdate.lblMSG.Text = "Cauculando Produto " + _sPrd + " Compra: " + Convert.ToString((x + 1));
                                        oMsgUpdate.lblMSG.Refresh();
                                        oMsgUpdate.Refresh();
                                        Application.DoEvents();
                                        // The chain is seeded with VALOR_COMPRA of the first
                                        // purchase; dPmu is declared outside the loop, so this
                                        // reset is what keeps the previous product's value out.
                                        if (x == 0)
                                        {
                                            dPmu = Convert.ToDecimal(_dtCompras.Rows[x]["VALOR_COMPRA"]);
                                        }
                                        qtdEstNegativo = Convert.ToDecimal(_dtCompras.Rows[x]["QTD_ESTOQUE_ANTERIOR"]);
                                        // vlrCompraNegativo receives the QTD_EMBALAGEM column and
                                        // is passed to PMU together with qtdEstNegativo from
                                        // QTD_ESTOQUE_ANTERIOR.
                                        vlrCompraNegativo = Convert.ToDecimal(_dtCompras.Rows[x]["QTD_EMBALAGEM"]);
                                        dPmu = CalcImposto.PMU(this, Convert.ToDecimal(_dtCompras.Rows[x]["VLR_ITEM"]), Convert.ToDecimal(_dtCompras.Rows[x]["QTD_PEDIDO"]),
                                                                Convert.ToDecimal(_dtCompras.Rows[x]["QTD_EMBALAGEM"]), _dtCompras.Rows[x]["NRO_CFOP"].ToString(),
                                                                Convert.ToDecimal(_dtCompras.Rows[x]["PER_DESC"]), Convert.ToDecimal(_dtCompras.Rows[x]["VLR_SUBSTITUICAO"]),
                                                                Convert.ToDecimal(_dtCompras.Rows[x]["VLR_IPI"]), _sPrd, ProPublicas.sCodLoja,
                                                                qtdEstNegativo, vlrCompraNegativo, dPmu, 0, Auxiliar.TipoConexao.Matricial) * Convert.ToDecimal(_dtCompras.Rows[x]["QTD_EMBALAGEM"]);
                                        // Only the last purchase writes the log entry and the
                                        // update, so each product gets one statement carrying the
                                        // final chained value.
                                        if (x == (_dtCompras.Rows.Count - 1))
                                        {
                                            sbLogUpdate.Append(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value + " PMU: " + dPmu.ToString() + " ");
                                            sbUpatePMU.AppendLine(classeDb.AtuEstoque(ProPublicas.sCodLoja, _sPrd, dPmu));
                                        }
                                    }
                                }
                                else
                                {
                                    // No purchase in the period, or the read failed; the product
                                    // is set to 0 only if the user answered Yes to the earlier
                                    // question.
                                    if (_bInlcn)
                                    {
                                        sbLogUpdate.Append(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString() + " PMU: VALOR_COMPRA ");
                                        sbUpatePMU.AppendLine(classeDb.AtuEstoque(ProPublicas.sCodLoja, _sPrd, 0));
                                    }
                                }
                            }
                            else
                            {
                                // Ultima Compra path: only the first row returned by UltimaCompras
                                // is used, with quantity 1, previous stock 0 and package 1 passed
                                // to PMU and VLR_ITEM as both item value and previous value.
                                _oComand.CommandText = classeDb.UltimaCompras(_sPrd, sDataBase, ProPublicas.sCodLoja);
                                if (_ado.GenericReadSql(ref _dtCompras, _oComand, "Compras", ref Ex, true) == true
                                    && _dtCompras.Rows.Count > 0)
                                {
                                    dPmu = Convert.ToDecimal(_dtCompras.Rows[0]["VLR_ITEM"]);
                                    dPmu = CalcImposto.PMU(this, dPmu, 1,
                                                            Convert.ToDecimal(_dtCompras.Rows[0]["QTD_EMBALAGEM"]), _dtCompras.Rows[0]["NRO_CFOP"].ToString(),
                                                            Convert.ToDecimal(_dtCompras.Rows[0]["PER_DESC"]), Convert.ToDecimal(_dtCompras.Rows[0]["VLR_SUBSTITUICAO"]),
                                                            Convert.ToDecimal(_dtCompras.Rows[0]["VLR_IPI"]), _sPrd, ProPublicas.sCodLoja,
                                                             0, 1, dPmu, 0, Auxiliar.TipoConexao.Matricial);
                                    // The PMU result is scaled by the package size; for example a
                                    // result of 2.50 with QTD_EMBALAGEM 12 stores 30.00.
                                    dPmu = dPmu * Convert.ToDecimal(_dtCompras.Rows[0]["QTD_EMBALAGEM"]);
                                    sbLogUpdate.Append(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value + " PMU: " + dPmu.ToString() + " ");
                                    sbUpatePMU.AppendLine(classeDb.AtuEstoque(ProPublicas.sCodLoja, _sPrd, dPmu));
                                }
                                else
                                {
                                    if (_bInlcn)
                                    {
                                        sbLogUpdate.Append(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value.ToString() + " PMU: VALOR_COMPRA ");
                                        sbUpatePMU.AppendLine(classeDb.AtuEstoque(ProPublicas.sCodLoja, _sPrd, 0));
                                    }
                                }
                            }
                            // Example: after "A PMU: 5 " a comma is added for product B; if B has
                            // no purchase and the answer was No, nothing follows and the comma is
                            // removed here, so the log stays "A PMU: 5 ".
                            if (sbLogUpdate.Length > 0 && sbLogUpdate[sbLogUpdate.Length - 1] == ',')
                            {
                                sbLogUpdate.Length--;
                            }
                        }

                        // Flushes the pending statements at row index 100, 200 and so on, counting
                        // all rows, marked or not; i > 0 skips row 0, where 0 % 100 is also 0. A
                        // failed execution keeps the statements to be sent again with the next
                        // batch.
                        if (i > 0 && (i % 100) == 0 && sbUpatePMU.ToString().Trim() != string.Empty)
                        {
                            _oComand.CommandText = sbUpatePMU.ToString();
                            if (_ado.GenericExecSqlNonQuery(_oComand, true, false, false, true) == true)
                            {
                                sbUpatePMU.Clear();
                            }
                        }
                    }

                    // Atualiza
                    if (sbUpatePMU.ToString().Trim() != string.Empty)
                    {
                        _oComand.CommandText = sbUpatePMU.ToString();
                        // A failure here shows a message and returns without logging or closing;
                        // batches already executed in the loop stay written.
                        if (_ado.GenericExecSqlNonQuery(_oComand, true, false, false, true) == true)
                        {
                            sbUpatePMU.Clear();
                        }
                        else
                        {
                            Auxiliar.FechaShow(ref oMsgUpdate);
                            MessageBox.Show(this, "Falha ao Gravar Preço de Custo!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                            return;
                        }
                    }

                    // The log records whether products without purchases were also reset, followed
                    // by the per-product list, under the company's DTA_FATURAMENTO date.
                    Conexao.Util.Registra_Ocor("Usuário Reiniciou Rentabilidade (Calculada) Sem Compra: " + _bInlcn.ToString() + "!" + sbLogUpdate.ToString(), oData.DToS(Convert.ToDateTime(Publicas.drEmpresa["DTA_FATURAMENTO"])), ProPublicas.sCodLoja, "P1", ProPublicas.sUser, ProPublicas.sUser);
                    MessageBox.Show(this, "Preço de Custo Atualizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                }
            }
            catch (Exception ex)
            {
                // Wrapped and rethrown; bt_ini_Click shows the message and re-enables its button.
                throw new Exception("Erro ReinicioCalculada \n" + ex.Message);
            }


        }

        /// <summary>
        /// Handles the "Compra" option of F2: collects the codes of the marked rows and hands them
        /// to sisDbAdm('u'), which builds the update with dbAdm.montaUpdate, in batches of 1000
        /// codes.
        /// </summary>
        private void ReiniciaNormal()
        {
            int cntCommit = 0;
            Data oData = new Data();
            StringBuilder sbProd = new StringBuilder();
            try
            {
                Auxiliar.FechaShow(ref oMsgUpdate);
                oMsgUpdate = new FrmShowAlert();
                oMsgUpdate.lblMSG.Text = "Atualizando Preço de Custo... ";
                oMsgUpdate.Show(this);
                oMsgUpdate.Refresh();
                oMsgUpdate.lblMSG.Refresh();
                bt_ini.Enabled = false;
                sbQuery.Clear();
                for (int i = 0; i <= (rent_dataGrid.Rows.Count - 1); i++)
                {
                    oMsgUpdate.lblMSG.Text = "Verificando Produto " + Convert.ToString(i);
                    oMsgUpdate.lblMSG.Refresh();
                    oMsgUpdate.Refresh();
                    bCell = Convert.ToBoolean(rent_dataGrid.Rows[i].Cells["Seleciona"].Value);
                    if (bCell)
                    {
                        // sbUpdate is a form field read by sisDbAdm('u'); codes are joined as a
                        // quoted list such as 'A1','B2', with embedded quotes doubled.
                        if (sbUpdate.ToString().Trim() != string.Empty)
                        {
                            sbUpdate.Append(",");
                        }
                        // sbProd holds the same codes unquoted, used only for the log entry.
                        if (sbProd.ToString().Trim() != "")
                        {
                            sbProd.Append(",");
                        }
                        sbProd.Append(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value);
                        sbUpdate.Append("'" + Convert.ToString(rent_dataGrid.Rows[i].Cells["COD_PRODUTO"].Value).Replace("'", "''") + "'");
                        cntCommit++;
                    }
                    // Processa de 1000 em 1000
                    if (bCell && cntCommit > 0 && (cntCommit % 1000) == 0)
                    {
                        // The bCell test makes each multiple of 1000 flush once: unmarked rows
                        // leave cntCommit unchanged and would otherwise trigger the flush again
                        // with an emptied list.
                        oMsgUpdate.lblMSG.Text = "Gravando Produtos !";
                        oMsgUpdate.lblMSG.Refresh();
                        oMsgUpdate.Refresh();
                        // cCaseQuery is a form field, so this value persists for every later
                        // sisDbAdm(cCaseQuery) call made by the form.
                        cCaseQuery = 'u';
                        sisDbAdm(cCaseQuery);
                        sbUpdate.Clear();
                    }
                }
                cCaseQuery = 'u';
                Auxiliar.FechaShow(ref oMsgUpdate);
                Auxiliar.FechaShow(ref oMsg);
                // Writes the remaining codes, fewer than 1000 or the tail after the last full
                // batch.
                if (sbUpdate.ToString().Trim() != string.Empty)
                {
                    sisDbAdm(cCaseQuery);
                }
                Conexao.Util.Registra_Ocor("Usuário Reiniciou Rentabilidade!" + sbProd.ToString(), oData.DToS(Convert.ToDateTime(Publicas.drEmpresa["DTA_FATURAMENTO"])), ProPublicas.sCodLoja, "P1", ProPublicas.sUser, ProPublicas.sUser);
                MessageBox.Show(this, "Preço de Custo Atualizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                Close();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro bt_ini_Click", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                // Both alerts are closed on every path, including when the update or logging
                // throws.
                Auxiliar.FechaShow(ref oMsgUpdate);
                Auxiliar.FechaShow(ref oMsg);
            }


        }

        /// <summary>
        /// The parameter has the same name as the field and hides it inside this method. 's'
        /// reloads the grid, 'u' writes the codes in sbUpdate, and any other character does
        /// nothing.
        /// </summary>
        private void sisDbAdm(char cCaseQuery)
        {
            try
            {
                Auxiliar.FechaShow(ref oMsg);

                // The connection opened in Load is attached to the shared command before each use.
                _oComand.Connection = objConn;
                switch (cCaseQuery)
                {
                    case 's':
                        try
                        {

                            oMsg = new FrmShowAlert();
                            oMsg.lblMSG.Text = "Verificando Produtos";
                            oMsg.Show(this);
                            oMsg.Refresh();
                            oMsg.lblMSG.Refresh();


                            sbQuery.Clear();
                            dbAdm.montaSelect(ref sbQuery);

                            // montaWhere both returns the full query and stores it in sWhere.
                            _oComand.CommandText = montaWhere(sbQuery);


                            _dtGrid = new DataTable();
                            // When rows come back, the same command is read a second time into
                            // _dtBanco, giving a separate table that grid edits do not touch; F12
                            // compares the grid's "$ Custo" against it, and each reload refreshes
                            // it.
                            if (_ado.GenericReadSql(ref _dtGrid, _oComand, string.Empty, ref Ex, true) == true && _dtGrid.Rows.Count > 0)
                            {
                                _dtBanco = new DataTable();
                                _ado.GenericReadSql(ref _dtBanco, _oComand, string.Empty, ref Ex, true);
                                Auxiliar.FechaShow(ref oMsg);
                                montaGrid();
                                mudaLinha();
                            }
                            else
                            {
                                // No rows, or a failed read, closes the form after the warning.
                                Auxiliar.FechaShow(ref oMsg);
                                MessageBox.Show(this, "Não foram encontrados registros!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                this.Close();

                            }
                        }
                        catch (Exception ex)
                        {
                            // Rethrown with a prefix so the outer catch below shows one message
                            // for this branch.
                            throw new Exception("sisDbAdm \n" + ex.Message);
                        }
                        break;

                    case 'u':
                        oMsg = new FrmShowAlert();
                        oMsg.lblMSG.Text = "Gravando Informações";
                        oMsg.Show(this);
                        oMsg.Refresh();
                        oMsg.lblMSG.Refresh();

                        // montaUpdate receives the comma-separated quoted code list built in
                        // ReiniciaNormal.
                        _oComand.CommandText = dbAdm.montaUpdate(sbUpdate.ToString());
                        _ado.GenericExecSqlNonQuery(_oComand, false, false, true, true);

                        Auxiliar.FechaShow(ref oMsg);
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro sisDbAdm", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                // Closes the alert even when reading or grid setup throws, so none stays on
                // screen.
                Auxiliar.FechaShow(ref oMsg);
            }
        }

        /// <summary>
        /// Refreshes the header boxes from the current row, mostly from hidden columns; without a
        /// current row the null access is caught and shown.
        /// </summary>
        private void mudaLinha()
        {
            try
            {
                rent_dataGrid.Select();
                tb_fornecedor.Text = rent_dataGrid.CurrentRow.Cells["DSC_FANTASIA"].Value.ToString();
                // A DBNull date gives an empty string from ToString, so the box is cleared instead
                // of converting; otherwise the date is formatted with DToC.
                if (rent_dataGrid.CurrentRow.Cells["DTA_ULTIMA_COMPRA"].Value.ToString() == string.Empty)
                {
                    tb_ultComp.Text = string.Empty;
                }
                else
                {
                    tb_ultComp.Text = oData.DToC(Convert.ToDateTime(rent_dataGrid.CurrentRow.Cells["DTA_ULTIMA_COMPRA"].Value));
                }
                tb_val.Text = rent_dataGrid.CurrentRow.Cells["$ Venda"].Value.ToString();
                if (rent_dataGrid.CurrentRow.Cells["DTA_ULTIMA_VENDA"].Value.ToString() == string.Empty)
                {
                    tb_ultVend.Text = string.Empty;
                }
                else
                {
                    tb_ultVend.Text = oData.DToC(Convert.ToDateTime(rent_dataGrid.CurrentRow.Cells["DTA_ULTIMA_VENDA"].Value));
                }

                // Curve and rank columns are copied as text, with no formatting.
                tb_rnkVal.Text = rent_dataGrid.CurrentRow.Cells["CURVA_RANKV"].Value.ToString();
                tb_qtdNum.Text = rent_dataGrid.CurrentRow.Cells["CURVA_RANKQ"].Value.ToString();
                tb_emb.Text = rent_dataGrid.CurrentRow.Cells["QTA_EMBALAGEM"].Value.ToString();
                tb_curVal.Text = rent_dataGrid.CurrentRow.Cells["CURVA_ABCV"].Value.ToString();
                tb_qtdLet.Text = rent_dataGrid.CurrentRow.Cells["CURVA_ABCQ"].Value.ToString();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro mudaLinha", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

        }

        /// <summary>
        /// KeyPreview is on, so these keys reach the form even when the grid has focus; each
        /// function key runs the handler of the button labelled with it.
        /// </summary>
        private void frm_rent_KeyUp(object sender, KeyEventArgs e)
        {
            try
            {
                switch (e.KeyCode)
                {
                    case Keys.F2:
                        bt_ini_Click(sender, e);
                        break;
                    case Keys.F5:
                        bt_marcar_Click(sender, e);
                        break;
                    case Keys.F6:
                        bt_todos_Click(sender, e);
                        break;
                    case Keys.F9:
                        bt_sair_Click(sender, e);
                        break;
                    case Keys.F12:
                        F12button_Click(sender, e);
                        break;
                    // Handled on key up, after the grid has already moved its current row, so the
                    // header shows the new row.
                    case Keys.Up:
                    case Keys.Down:
                        mudaLinha();
                        break;
                    // These keys are listed but do nothing.
                    case Keys.F3:
                        break;
                    case Keys.F4:
                        break;
                    case Keys.F7:
                        break;
                    case Keys.F8:
                        break;
                    case Keys.F10:
                        break;
                    case Keys.F11:
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Erro mudaLinha", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// The grid is read-only, so typing never opens an editor; this handler instead feeds each
        /// digit or control key to FormatVal.Valor against a scratch TextBox holding the cell text
        /// and writes the result back into the cell.
        /// </summary>
        private void rent_dataGrid_KeyPress(object sender, KeyPressEventArgs e)
        {
            int iColumnIndex, iLineIndex;
            TextBox tb_Valor = new TextBox();
            try
            {
                if (char.IsNumber(e.KeyChar) || char.IsControl(e.KeyChar))
                {
                    if ((rent_dataGrid.Enabled) && (rent_dataGrid.RowCount > 0))
                    {
                        iLineIndex = rent_dataGrid.CurrentRow.Index;
                        iColumnIndex = rent_dataGrid.CurrentCell.ColumnIndex;

                        // Only the "$ Custo" column accepts typing; other columns ignore the key.
                        if ((iLineIndex >= 0) && (rent_dataGrid.Columns[iColumnIndex].Name == "$ Custo"))
                        {

                            tb_Valor.Text = rent_dataGrid.Rows[iLineIndex].Cells[iColumnIndex].Value.ToString();
                            // First key after entering or validating the cell: starts from empty
                            // text, so the old value is replaced rather than extended.
                            if (_bSel)
                            {
                                tb_Valor.Text = string.Empty;
                                _bSel = false;
                            }
                            // The caret moves one place per key, control keys included; typing
                            // three digits uses positions 0, 1 and 2.
                            tb_Valor.SelectionStart = _iPosicao;
                            FormatVal.Valor(ref e, ref tb_Valor, false, 2);
                            _iPosicao = _iPosicao + 1;
                            rent_dataGrid.Rows[iLineIndex].Cells[iColumnIndex].Value = tb_Valor.Text;
                        }

                    }
                }


            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro Rent_DataGrid_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

        }

        /// <summary>
        /// When a "$ Custo" cell is left, its text is formatted by FormatVal.Valor with no key
        /// event, written back, and profitability recomputed; clicking the exit button skips this
        /// step.
        /// </summary>
        private void rent_dataGrid_CellValidated(object sender, DataGridViewCellEventArgs e)
        {
            int iColumnIndex, iLineIndex;
            TextBox tb_Valor = new TextBox();
            KeyPressEventArgs eK = null;
            try
            {
                if ((rent_dataGrid.Enabled) && (rent_dataGrid.RowCount > 0) && !bt_sair.Focused)
                {
                    iLineIndex = rent_dataGrid.CurrentRow.Index;
                    iColumnIndex = rent_dataGrid.CurrentCell.ColumnIndex;

                    if ((iLineIndex >= 0) && (rent_dataGrid.Columns[iColumnIndex].Name == "$ Custo"))
                    {
                        // Re-arms the replace-on-first-key behaviour and resets the caret so the
                        // next edit starts fresh.
                        _bSel = true;
                        tb_Valor.Text = rent_dataGrid.Rows[iLineIndex].Cells[iColumnIndex].Value.ToString();
                        _iPosicao = 0;
                        _dtBanco.Select("COD_PRODUTO = '" + rent_dataGrid.Rows[iLineIndex].Cells["COD_PRODUTO"].Value.ToString() + "'");
                        FormatVal.Valor(ref eK, ref tb_Valor, true, 2);
                        rent_dataGrid.Rows[iLineIndex].Cells[iColumnIndex].Value = tb_Valor.Text;
                        // Recomputes from the current row: profit = VALOR_VENDA - (cost - tax) and
                        // percent = profit * 100 / VALOR_VENDA; for cost 10, tax 2 and sale 15
                        // this gives 7 and about 46.67, and a sale of 0 leaves the percent at 0.
                        CalculaRentabilidade();
                    }

                }


            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro Rent_DataGrid_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }

        }
    }
}
