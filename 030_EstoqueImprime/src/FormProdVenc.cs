/*
 * Builds one of four local RDLC reports in the form's ReportViewer, chosen by the one-letter
 * _sTipo code that the Load handler reads. Each report method first asks the user for a period or
 * selection in a modal dialog, then fills a DataTable by sending SQL text from Comando or
 * StringConexao through the shared oComando and oAdo pair. It binds that table to the
 * reportViewer1 control through DataTableBindingSource, sets report parameters and refreshes the
 * viewer. A progress alert form, oShowAlert, is shared across the methods and closed by the Load
 * handler when still visible. Errors inside a report method are wrapped and rethrown, so the Load
 * handler's message box is where they reach the user.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;
using Auxiliares;
using TorneRia;
using Almevik;
using static Conexao.ADOSeven;
using Conexao;
using Sel001;

namespace Estoque_Imprime
{
    public partial class FormProdVenc : Form
    {
        #region Variaveis
        /// <summary>
        /// SQL text built by PBM or ProdutoVencido just before it is assigned to oComando.
        /// </summary>
        string sCommand;
        /// <summary>
        /// Working buffer for ConsultaLoja; it is reset at the start of each call, so its value
        /// only matters as that method's result.
        /// </summary>
        string sAux;
        string sPeriodo = string.Empty;
        /// <summary>
        /// Progress window shown while a report is generated; each report method replaces it with a
        /// new instance, and the Load handler's finally block closes whichever one is still
        /// visible.
        /// </summary>
        private FrmShowAlert oShowAlert = new FrmShowAlert();
        /// <summary>
        /// Rows behind the PBM and expired-products reports; replaced on every run.
        /// </summary>
        private DataTable dtProdVenc;
        /// <summary>
        /// Supplies the SQL text for the store lookup, PBM, expired-products and service-level
        /// queries.
        /// </summary>
        Comando ClassComando = new Comando();
        /// <summary>
        /// Runs oComando and fills a DataTable or DataSet passed by reference; the table name
        /// argument and this form's Ex field go along on every call.
        /// </summary>
        GenericSql oAdo = new GenericSql();
        /// <summary>
        /// Single command object reused by every query; each method sets Connection and CommandText
        /// before calling oAdo.
        /// </summary>
        GenericCommand oComando = new GenericCommand();
        DataTable dtLoja = new DataTable();
        DataSet dsProdVenc = new DataSet();
        /// <summary>
        /// Passed by reference to every GenericReadSql call; the catch blocks declare their own Ex
        /// and do not read this field.
        /// </summary>
        Exception Ex = new Exception();
        SStrings objSTR = new SStrings();
        Auxiliar objAUX = new Auxiliar();
        /// <summary>
        /// Period dialog shared by PBM and ProdutoVencido; its sDtInicio and sDtFinal give the
        /// range and bF9 marks a cancelled dialog.
        /// </summary>
        Formdat001 Dat001 = new Formdat001();
        Data oData = new Data();
        /// <summary>
        /// Report code set by the caller before the form loads: "A" products, "B" PBM, "N" service
        /// level, "P" expired products. Empty means "P"; any other letter builds no report.
        /// </summary>
        public string _sTipo = string.Empty; 
        #endregion
        /// <summary>
        /// The catch only shows the message, so the form object is still returned to the caller
        /// even when InitializeComponent failed.
        /// </summary>
        public FormProdVenc()
        {
            try
            {
                InitializeComponent();
            }
            catch (Exception Ex)
            {
                MessageBox.Show(Ex.Message, "Erro FormProdVenc", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
            }
        }

        /// <summary>
        /// Takes a table by reference and a DataSet, and its body does nothing.
        /// </summary>
        private void AlimentaTable(ref DataTable dtNivel, DataSet dsTable)
        {
        }

        /// <summary>
        /// Dispatches on _sTipo once the form loads, then refreshes the viewer whether or not a
        /// report was set up.
        /// </summary>
        private void FormProdVenc_Load(object sender, EventArgs e)
        {
            try
            {
                // Empty code defaults to the expired-products report, so a caller that never sets
                // _sTipo still gets a report.
                if (_sTipo == "")
                    _sTipo = "P";


                // Upper-casing lets "a", "b", "n" and "p" select the same cases; an unmatched
                // letter leaves the designer title "Relatório" and an empty viewer.
                switch(_sTipo.ToUpper())
                {
                    case "A":
                        Produtos();
                        this.Text = "Relatório De Produtos";
                        break;
                    case "B":
                        PBM();
                        this.Text = "Relatório PBM";
                        break;
                    case "N":
                        NivelServico();
                        this.Text = "Relatório Nivel Serviço";
                        break;
                    case "P":
                        ProdutoVencido();
                        this.Text = "Relatório Produtos Vencidos";
                        break;
                }
            }            
            catch (Exception Ex)
            {
                // Report methods rethrow as a new Exception whose message starts with the method
                // name, e.g. "Erro PBM" followed by the original text on a new line, and that
                // message is what shows here.
                MessageBox.Show(Ex.Message, "Erro FormProdVenc_Load", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // A report method that threw after showing its progress alert would leave it open;
                // this closes it. ProdutoVencido closes its own alert on success, so Visible
                // guards against a second Close.
                if (oShowAlert.Visible)
                {
                    oShowAlert.Close();
                }
            }
            // Runs after the finally block, so the viewer is refreshed even when the chosen report
            // failed or found no data.
            this.reportViewer1.RefreshReport();
        }

        /// <summary>
        /// Returns the first column of each row for the current store code joined with ", ", or
        /// string.Empty when there are no rows or the query throws.
        /// </summary>
        private string ConsultaLoja()
        {
            try
            {
                sAux = string.Empty;
                dtLoja = new DataTable();
                // Points the shared command at the global connection before the query;
                // ConsultaLoja takes the store code by reference.
                oComando.Connection = GenericCommand.GenericConnection;
                oComando.CommandText = ClassComando.ConsultaLoja(ref Almevik.ProPublicas.sCodLoja);
                oAdo.GenericReadSql(ref dtLoja, oComando, "Loja", ref Ex, true);
                if (dtLoja.Rows.Count > 0)
                {
                    // Each value gets ", " appended, e.g. rows "01" and "02" give "01, 02, ".
                    for (int i = 0; i < dtLoja.Rows.Count; i++)
                    {
                        sAux = sAux + dtLoja.Rows[i][0].ToString() + ", ";
                    }
                    if (sAux.Length > 0)
                    {
                        // Drops the last two characters, the trailing ", ", so "01, 02, " becomes
                        // "01, 02".
                        sAux = sAux.Substring(0, sAux.Length - 2);
                    }
                }
                else
                    sAux = string.Empty;
                return sAux;
            }
            catch (Exception Ex)
            {
                // Failure is shown here and not rethrown, so ProdutoVencido still builds its
                // report with an empty store parameter.
                MessageBox.Show(Ex.Message, "Erro ConsultaLoja", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1);
                return string.Empty;
            }
        }

        /// <summary>
        /// Replaces the caller's table with a fresh one holding the six service-level columns;
        /// Columns.Add with only a name creates string columns, so numeric values are stored as
        /// text.
        /// </summary>
        private void DesenhaNivel(ref DataTable dtNivel)
        {
            dtNivel = new DataTable();
            dtNivel.Columns.Add("COD_LINHA_PRODUTO");
            dtNivel.Columns.Add("DSC_LINHA_PRODUTO");
            dtNivel.Columns.Add("CURVA_ABCQ");
            dtNivel.Columns.Add("QTD_PRODUTO");
            dtNivel.Columns.Add("QTD_ZERADO");
            dtNivel.Columns.Add("PER_NIVEL");
        }

        /// <summary>
        /// Asks for a period, queries PBM rows for the current store and binds them to
        /// PbmReport.rdlc with five parameters.
        /// </summary>
        private void PBM()
        {
            try
            {
                ReportParameter[] parametros = new ReportParameter[5];
                ReportDataSource relatPBM = new ReportDataSource();
                Dat001.faturamentoLabel.Text = "Período";
                // Modal, so the code below only runs after the user closes the period dialog.
                Dat001.ShowDialog();
                // bF9 means the dialog was cancelled, so the whole form is closed and no query
                // runs.
                if (Dat001.bF9)
                {
                    this.Close();
                }
                else
                {
                    // A new alert is shown and refreshed by hand, because the query below blocks
                    // the UI thread and the label would not paint otherwise.
                    oShowAlert = new FrmShowAlert();
                    oShowAlert.lblMSG.Text = "Gerando Relatório...";
                    oShowAlert.Show();
                    oShowAlert.lblMSG.Refresh();
                    oShowAlert.Refresh();
                    // The start date gets " 00:00:00" and the end date " 23:59:59", so both whole
                    // days fall inside the range, e.g. 01/03 to 31/03 covers all of 31/03.
                    sCommand = ClassComando.PBM(ProPublicas.sCodLoja, oData.CToS(Dat001.sDtInicio) + " 00:00:00",
                        oData.CToS(Dat001.sDtFinal) + " 23:59:59");

                    dtProdVenc = new DataTable();
                    this.dsProdVenc = new DataSet();

                    oComando.Connection = GenericCommand.GenericConnection;
                    oComando.CommandText = sCommand;
                    oAdo.GenericReadSql(ref dtProdVenc, oComando, "Produtos Vencimento", ref Ex, true);

                    if (dtProdVenc.Rows.Count > 0)
                    {
                        // The embedded resource name must match the RDLC built into this assembly;
                        // clearing DataSources first keeps a data source from an earlier report
                        // from being left behind.
                        this.reportViewer1.LocalReport.ReportEmbeddedResource = "Estoque_Imprime.Report.PbmReport.rdlc";
                        this.reportViewer1.LocalReport.DataSources.Clear();

                        // Decimal places for values and quantities come from the global settings,
                        // so the report formats numbers the same way as the rest of the program.
                        parametros[0] = new ReportParameter("iCasasVlr", Almevik.ProPublicas.iCasasVlr.ToString(), false);
                        parametros[1] = new ReportParameter("iCasasQtd", Almevik.ProPublicas.iCasasQtd.ToString(), false);

                        parametros[2] = new ReportParameter("DtaInicial", Dat001.sDtInicio, false);
                        parametros[3] = new ReportParameter("DtaFinal", Dat001.sDtFinal, false);
                        // DtaAtual stamps the report with the current date and time formatted by
                        // oData.DToST.
                        parametros[4] = new ReportParameter("DtaAtual", oData.DToST(DateTime.Now, false), false);
                        // The data source name must equal the dataset name declared inside
                        // PbmReport.rdlc, or the viewer cannot bind the rows.
                        relatPBM.Name = "DataSet1";
                        DataTableBindingSource.DataSource = dtProdVenc;
                        relatPBM.Value = DataTableBindingSource;
                        this.reportViewer1.LocalReport.DataSources.Add(relatPBM);
                        // Parameters are set after the data source is added and before the refresh
                        // that renders the report.
                        this.reportViewer1.LocalReport.SetParameters(parametros);
                        this.reportViewer1.RefreshReport();

                    }
                    else
                    {
                        // With no rows the user is told and the form closes instead of showing an
                        // empty report.
                        MessageBox.Show(this, "Não Há Dados Para Esta Consulta !", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        Close();
                    }
                }

            }
            catch (Exception Ex)
            {
                // Wrapping with the method name lets the Load handler's message show which report
                // failed.
                throw new Exception("Erro PBM \n" + Ex.Message);
            }
        }

        /// <summary>
        /// Lets the user build a product filter in FrmSel001, then lists the matching products in
        /// Produtos.rdlc with three parameters.
        /// </summary>
        private void Produtos()
        {
            Almevik.ProPublicas.PadraoSelecao oPadrao = new Almevik.ProPublicas.PadraoSelecao();
            string SQL = string.Empty;
            ReportParameter[] parametros = new ReportParameter[3];
            ReportDataSource relatProdutos = new ReportDataSource();
            DataTable dtProduto = new DataTable();
            Data oData = new Data();
            FrmSel001 oSel = new FrmSel001();

            try
            {
                // Type "P" selects the product filter screen; oSelecionado holds the chosen filter
                // when the dialog is not left with Sair.
                oSel.sTipo = "P";
                oSel.ShowDialog(this);
                // Leaving with Sair returns before any alert or query, so the form stays open with
                // an empty viewer.
                if (!oSel.Sair)
                    oPadrao = oSel.oSelecionado;
                else
                    return;

                oShowAlert = new FrmShowAlert();
                oShowAlert.lblMSG.Text = "Gerando Relatório...";
                oShowAlert.Show();
                oShowAlert.lblMSG.Refresh();
                oShowAlert.Refresh();
                oComando.Connection = GenericCommand.GenericConnection;
                // SelectSelecao writes the SELECT for the chosen filter and current store into SQL
                // by reference; the ORDER BY is appended after it, so the built text must end
                // where an ORDER BY may follow.
                StringConexao.SelectSelecao(ref SQL, oPadrao, ProPublicas.sCodLoja, false, false, string.Empty, false, false, string.Empty, false);


                // Sorts by the technical description when it is present and non-empty, otherwise
                // by the product description, so products without a technical name still sort by
                // their plain name.
                SQL += " ORDER BY CASE WHEN ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO,'') = '' THEN TB_PRODUTO_BASICO.DSC_PRODUTO ELSE TB_PRODUTO_BASICO.DSC_TECNICO END \n";
                oComando.CommandText = SQL;
                oAdo.GenericReadSql(ref dtProduto, oComando, "Produtos Vencimento", ref Ex, true);

                if (dtProduto.Rows.Count > 0)
                {
                    this.reportViewer1.LocalReport.ReportEmbeddedResource = "Estoque_Imprime.Report.Produtos.rdlc";
                    this.reportViewer1.LocalReport.DataSources.Clear();

                    parametros[0] = new ReportParameter("iCasasVlr", Almevik.ProPublicas.iCasasVlr.ToString(), false);
                    parametros[1] = new ReportParameter("iCasasQtd", Almevik.ProPublicas.iCasasQtd.ToString(), false);
                    // dtGeracao carries the generation time as text formatted by oData.DToCT.
                    parametros[2] = new ReportParameter("dtGeracao", oData.DToCT(DateTime.Now), false);

                    // "Dados" must match the dataset name inside Produtos.rdlc.
                    relatProdutos.Name = "Dados";
                    DataTableBindingSource.DataSource = dtProduto;
                    relatProdutos.Value = DataTableBindingSource;
                    this.reportViewer1.LocalReport.DataSources.Add(relatProdutos);
                    this.reportViewer1.LocalReport.SetParameters(parametros);
                    this.reportViewer1.RefreshReport();
                }
                else
                {
                    MessageBox.Show(this, "Não Há Dados Para Esta Consulta !", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    Close();
                }
            }
            catch (Exception Ex)
            {
                throw new Exception("Erro Produtos \n" + Ex.Message);
            }
        }

        /// <summary>
        /// Asks for a period, reads expired lots for the current store into a DataSet and shows the
        /// first table in RelatProdVenc.rdlc with the store list as parameter.
        /// </summary>
        private void ProdutoVencido()
        {
            try
            {
                ReportParameter[] parametros = new ReportParameter[1];
                ReportDataSource relatProdVenc = new ReportDataSource();
                Dat001.faturamentoLabel.Text = "Período";
                Dat001.ShowDialog();
                if (Dat001.bF9)
                {
                    Close();
                }
                else
                {
                    oShowAlert = new FrmShowAlert();
                    oShowAlert.lblMSG.Text = "Gerando Relatório...";
                    oShowAlert.Show();
                    oShowAlert.lblMSG.Refresh();
                    oShowAlert.Refresh();
                    // Same whole-day range as PBM, but this query takes the store code as its last
                    // argument instead of its first.
                    sCommand = ClassComando.RelatProdVenc(oData.CToS(Dat001.sDtInicio) + " 00:00:00", oData.CToS(Dat001.sDtFinal) + " 23:59:59 ",
                        ProPublicas.sCodLoja);
                    
                    dtProdVenc = new DataTable();
                    this.dsProdVenc = new DataSet();

                    oComando.Connection = GenericCommand.GenericConnection;
                    oComando.CommandText = sCommand;
                    // This call fills a DataSet, so the next check needs both a table and rows
                    // before anything is bound.
                    oAdo.GenericReadSql(ref dsProdVenc, oComando, "Produtos Vencimento", ref Ex, true);

                    // Zero tables and a table with zero rows both lead to the same warning and
                    // close.
                    if (dsProdVenc.Tables.Count > 0)
                    {
                        dtProdVenc = dsProdVenc.Tables[0];

                        if (dtProdVenc.Rows.Count > 0)
                        {
                            // The alert is raised so the per-row counter stays visible over this
                            // form while the rows are cleaned.
                            oShowAlert.BringToFront();
                            for (int i = 0; i < dtProdVenc.Rows.Count; i++)
                            {
                                // Shows progress as e.g. "Produto 3 de 10"; i is zero-based, hence
                                // i + 1.
                                oShowAlert.lblMSG.Text = "Produto " + (i + 1) + " de " + dtProdVenc.Rows.Count;
                                oShowAlert.lblMSG.Refresh();
                                oShowAlert.Refresh();

                                // Trims code padding so product codes print without surrounding
                                // blanks; the column must exist in the result or the indexer
                                // throws.
                                dtProdVenc.Rows[i]["COD_PRODUTO"] = dtProdVenc.Rows[i]["COD_PRODUTO"].ToString().Trim();
                                // QTA_LOTE is rewritten through objAUX.FormatDec using the value
                                // decimal-places setting, not the quantity one, before the report
                                // sees it.
                                dtProdVenc.Rows[i]["QTA_LOTE"] = objAUX.FormatDec(dtProdVenc.Rows[i]["QTA_LOTE"].ToString(), Almevik.ProPublicas.iCasasVlr, true);
                            }
                            // Closed here on success; the Load handler's finally only acts if it
                            // is still visible.
                            oShowAlert.Close();

                            this.reportViewer1.LocalReport.DataSources.Clear();

                            // ConsultaLoja runs its own query on the shared oComando, which is
                            // safe at this point only because the expired-products rows are
                            // already read.
                            parametros[0] = new ReportParameter("sLoja", ConsultaLoja(), false);

                            // "dsRelatProdVenc" must match the dataset name inside
                            // RelatProdVenc.rdlc.
                            relatProdVenc.Name = "dsRelatProdVenc";
                            DataTableBindingSource.DataSource = dtProdVenc;
                            relatProdVenc.Value = DataTableBindingSource;

                            this.reportViewer1.LocalReport.ReportEmbeddedResource = "Estoque_Imprime.Report.RelatProdVenc.rdlc";

                            this.reportViewer1.LocalReport.DataSources.Add(relatProdVenc);

                            this.reportViewer1.LocalReport.SetParameters(parametros);
                            this.reportViewer1.RefreshReport();

                        }
                        else
                        {
                            MessageBox.Show(this, "Não Há Dados Para Esta Consulta !", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            Close();
                        }
                    }
                    else
                    {
                        MessageBox.Show(this, "Não Há Dados Para Esta Consulta !", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        Close();
                    }

                }
            }
            catch (Exception Ex)
            {
                throw new Exception("Erro ProdutoVencido \n" + Ex.Message);
            }
        }
        /// <summary>
        /// Asks for a period and a selection, runs the service-level query once per selection row,
        /// or once with the single chosen filter, and shows Nivel.rdlc only if dtQueryNivel ends
        /// with rows.
        /// </summary>
        private void NivelServico()
        {
            FormDat002 Dat002 = new FormDat002();
            Data oData = new Data();
            FrmSel001 oSel = new FrmSel001();
            ReportDataSource relatNivelServico = new ReportDataSource();
            DataTable dtQueryNivel;
            string sInicio, sFinal;
            DataSet dtNivel = new DataSet();
            Almevik.ProPublicas.PadraoSelecao oPadrao = new Almevik.ProPublicas.PadraoSelecao();

            try
            {
                dtQueryNivel = new DataTable();


                // FormDat002 supplies the period; _bF9 set means cancel, and then nothing else
                // happens and the form stays open.
                Dat002.ShowDialog(this);
                if (!Dat002._bF9)
                {
                    // Type "T" opens the selection screen whose dtSel can hold several saved
                    // filter rows.
                    oSel.sTipo = "T";
                    oSel.ShowDialog(this);

                    sInicio = Dat002.sDtInicio; sFinal = Dat002.sDtFinal;

                    if (!oSel.Sair)
                    {

                        oComando.Connection = GenericCommand.GenericConnection;
                        
                        
                        // Each row of dtSel is turned into its own PadraoSelecao and queried
                        // separately; with no rows the single filter oSelecionado is used instead.
                        if(oSel.dtSel.Rows.Count > 0)
                        {  
                            DesenhaNivel(ref dtQueryNivel);
                            for (int i = 0; i < oSel.dtSel.Rows.Count; i++)
                            {         
                                oPadrao = new Almevik.ProPublicas.PadraoSelecao();
                                // Convert.ToDecimal, ToInt32 and ToChar throw on DBNull or text
                                // that does not convert, so any empty numeric cell in the
                                // selection aborts the whole report through the catch below.
                                oPadrao.dDias = Convert.ToDecimal(oSel.dtSel.Rows[i]["NRO_DIA"]);
                                oPadrao.sEstDe = oSel.dtSel.Rows[i]["ESTOQUE_DE"].ToString();
                                oPadrao.sEstAte = oSel.dtSel.Rows[i]["ESTOQUE_ATE"].ToString();
                                oPadrao.dPrecode = Convert.ToDecimal(oSel.dtSel.Rows[i]["PRECO_DE"]);
                                oPadrao.dPrecoate = Convert.ToDecimal(oSel.dtSel.Rows[i]["PRECO_ATE"]);
                                oPadrao.dEmb = Convert.ToDecimal(oSel.dtSel.Rows[i]["QTA_EMBALAGEM"]);
                                oPadrao.dMin = Convert.ToDecimal(oSel.dtSel.Rows[i]["ESTOQUE_MINIMO"]);
                                oPadrao.dValoripi = Convert.ToDecimal(oSel.dtSel.Rows[i]["VALOR_IPI"]);
                                oPadrao.cCurva = Convert.ToChar(oSel.dtSel.Rows[i]["CURVA"]);
                                oPadrao.sDescricaode = oSel.dtSel.Rows[i]["DESCRICAO_DE"].ToString();
                                oPadrao.sDescricaoate = oSel.dtSel.Rows[i]["DESCRICAO_ATE"].ToString();
                                oPadrao.sSubstancia = oSel.dtSel.Rows[i]["COD_SUBSTANCIA"].ToString();
                                oPadrao.sFabricante = oSel.dtSel.Rows[i]["COD_FABRICANTE"].ToString();
                                oPadrao.sFornecedor = oSel.dtSel.Rows[i]["COD_FORNECEDOR"].ToString();
                                oPadrao.sLinha = oSel.dtSel.Rows[i]["COD_LINHA"].ToString();
                                oPadrao.sAtributo1 = oSel.dtSel.Rows[i]["COD_ATRIBUTO_1"].ToString();
                                oPadrao.sAtributo2 = oSel.dtSel.Rows[i]["COD_ATRIBUTO_2"].ToString();
                                oPadrao.sCurvaqtd = oSel.dtSel.Rows[i]["CURVA_ABCQ"].ToString();
                                oPadrao.sCurvavalor = oSel.dtSel.Rows[i]["CURVA_ABCV"].ToString();
                                oPadrao.sKit = oSel.dtSel.Rows[i]["FLAG_KIT"].ToString();
                                oPadrao.sTipo = oSel.dtSel.Rows[i]["COD_TIPO_PRODUTO"].ToString();
                                oPadrao.sEndereco = oSel.dtSel.Rows[i]["COD_ENDERECO_PRODUTO"].ToString();
                                oPadrao.sGrupo = oSel.dtSel.Rows[i]["COD_GRUPO_PRODUTO"].ToString();
                                oPadrao.sClassificacao = oSel.dtSel.Rows[i]["COD_CLASSIFICACAO"].ToString();
                                oPadrao.sTributacao = oSel.dtSel.Rows[i]["COD_TRIBUTACAO"].ToString();
                                oPadrao.sTributacaoporcentagen = oSel.dtSel.Rows[i]["PER_TRIBUTACAO"].ToString();
                                oPadrao.sSituacao = oSel.dtSel.Rows[i]["COD_SITUACAO"].ToString();
                                // An empty status cell is treated as "A".
                                if(oSel.dtSel.Rows[i]["FLAG_STATUS"].ToString() == string.Empty)
                                {
                                    oPadrao.sStatus = "A";
                                }
                                else
                                {
                                    oPadrao.sStatus = oSel.dtSel.Rows[i]["FLAG_STATUS"].ToString();
                                }

                                oPadrao.sVencimento = oSel.dtSel.Rows[i]["DTA_VENCIMENTO"].ToString();
                                oPadrao.iRankingqtdde = Convert.ToInt32(oSel.dtSel.Rows[i]["RANKING_QDE"].ToString());
                                oPadrao.iRankingqtdate = Convert.ToInt32(oSel.dtSel.Rows[i]["RANKING_QATE"]);
                                oPadrao.dRankingvalorde = Convert.ToDecimal(oSel.dtSel.Rows[i]["RANKING_VDE"].ToString());
                                oPadrao.dRankingvalorate = Convert.ToDecimal(oSel.dtSel.Rows[i]["RANKING_VATE"].ToString());
                                oPadrao.sMenorque = oSel.dtSel.Rows[i]["MENOR_QUE"].ToString();
                                oPadrao.sMaiorque = oSel.dtSel.Rows[i]["MAIOR_QUE"].ToString();
                                oPadrao.sPrecode = oSel.dtSel.Rows[i]["DTA_PRECODE"].ToString();
                                oPadrao.sPrecoate = oSel.dtSel.Rows[i]["DTA_PRECOATE"].ToString();
                                // Writes the row's store into the global store code, so the query
                                // uses that store and the value stays changed for the rest of the
                                // program after the loop.
                                ProPublicas.sCodLoja = oSel.dtSel.Rows[i]["COD_LOJA"].ToString();
                                oPadrao.sVendade = oSel.dtSel.Rows[i]["VENDA_DE"].ToString();
                                oPadrao.sVendaate = oSel.dtSel.Rows[i]["VENDA_ATE"].ToString();
                                oPadrao.sCodPromo = oSel.dtSel.Rows[i]["COD_PROMOCAO"].ToString();
                                oPadrao.sPbm = oSel.dtSel.Rows[i]["COD_PBM"].ToString();
                                // Only the text "S" counts as true for the sales and quotation
                                // flags; any other value, including empty, is false.
                                oPadrao.bVenda = (oSel.dtSel.Rows[i]["FLG_VENDAS"].ToString() == "S");
                                oPadrao.bOrcamento = (oSel.dtSel.Rows[i]["FLG_ORCAMENTOS"].ToString() == "S");

                                // Uses the period from FormDat002 as plain text, with no time part
                                // added as in PBM.
                                oComando.CommandText = ClassComando.NivelServico(ProPublicas.sCodLoja, sInicio, sFinal, oPadrao);
                                oAdo.GenericReadSql(ref dtNivel, oComando, "Nivel", ref Ex, true);
                                // The result is read only when the DataSet holds at least three
                                // tables, and then the loop walks the rows of the third table.
                                if (dtNivel.Tables.Count >= 3)
                                {
                                    for (int j = 0; j < dtNivel.Tables[2].Rows.Count; j++)
                                    {
                                    }                                   
                                }

                            }
                        }
                        else
                        {
                            // Single-filter path: one query with the filter from the selection
                            // dialog and the current store code.
                            oComando.CommandText = ClassComando.NivelServico(ProPublicas.sCodLoja, sInicio, sFinal, oSel.oSelecionado);
                            oAdo.GenericReadSql(ref dtNivel, oComando, "Nivel", ref Ex, true);

                            if (dtNivel.Tables.Count >= 3)
                            {
                                // Here the result table is only created after the query returns
                                // three or more tables; otherwise dtQueryNivel stays the empty
                                // table made at the start.
                                DesenhaNivel(ref dtQueryNivel);
                                for (int j = 0; j < dtNivel.Tables[2].Rows.Count; j++)
                                {
                                }
                            }
                        }


                        // With no rows, nothing is bound and no warning is shown, unlike the other
                        // reports; the viewer stays empty.
                        if (dtQueryNivel.Rows.Count > 0)
                        {
                            this.reportViewer1.LocalReport.ReportEmbeddedResource = "Estoque_Imprime.Report.Nivel.rdlc";
                            this.reportViewer1.LocalReport.DataSources.Clear();

                            relatNivelServico.Name = "";
                            DataTableBindingSource.DataSource = dtQueryNivel;
                            relatNivelServico.Value = DataTableBindingSource;

                            this.reportViewer1.LocalReport.DataSources.Add(relatNivelServico);
                            this.reportViewer1.RefreshReport();
                        }

                    }
                    

                }
            }
            catch (Exception Ex)
            {
                // Wraps the failure with the method name, like the other report methods, for the
                // Load handler to show.
                throw new Exception("Erro NivelServico \n" + Ex.Message);
            }
        }

    }
}
