/*
 * Loads orders for a date range, gets tracking labels for the selected orders, closes a PLP over
 * labelled orders, prints labels and opens the PLP printing form. Filtering runs
 * PutServicosFiltro, then CarregarDadosAsync fills _dtDados and _dtDadosProdutos, then
 * DesenharTela turns order rows into list items whose hidden columns hold the data the later
 * handlers read back by column name. GerarEtiquetas, FecharPLP and ButtonImprimir_Click all start
 * from GetSelectedItens and look the full order row up again in _dtDados by ide_pedido, so the
 * list and the tables must come from the same load. The _bClose flag joins F9, the close box and a
 * failed load into one closing path.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using clseCommerce.Classes;
using System.IO.Compression;
using System.IO;
using System.Data;
using System.Threading.Tasks;

namespace clseCommerce.Forms
{
    public partial class FormGerarEtiquetas : Form
    {
        #region Variaveis
        /// <summary>
        /// The three public fields must be assigned before the form loads: Load, DesenharTela and
        /// every action read them with no null checks. _oAtivo supplies the posting credentials in
        /// oDadosCorreio, and its Descricao picks the enum value that decides whether DesenharTela
        /// adds any rows.
        /// </summary>
        public eCommerce _oEcommerce;
        public eCommerce.eCommerceAtivos _oAtivo;
        /// <summary>
        /// Each entry is matched by CodigoeCommerce against an order's ide_transportadora. An order
        /// with no matching entry is never listed, so it cannot get a label or be printed.
        /// </summary>
        public List<eCommerce.DadosTransportador> _lsCorreiosCfg;

        /// <summary>
        /// Created in Load. FecharPLP serializes the posting document with it, so FecharPLP must
        /// not run before Load has finished that step.
        /// </summary>
        private Auxiliares.clsXMLJSonClass oXMLClass;
        /// <summary>
        /// Replaced on every load. Every action looks order data up here by ide_pedido, so the list
        /// must be redrawn after each load or the lookups can miss rows that the list still shows.
        /// </summary>
        private DataTable _dtDados;
        private DataTable _dtDadosProdutos;
        /// <summary>
        /// Kept between calls so PutServicosFiltro can fill the same instance each time. The same
        /// reference is also handed to FormImprimirPLPs.
        /// </summary>
        private clsServicosFiltro oServicosFiltro;

        /// <summary>
        /// While false, FormClosing sends every close attempt through F9Button_Click and cancels it
        /// unless that call sets the flag. Load sets it to false, and the load-failure path sets it
        /// to true before calling Close.
        /// </summary>
        private bool _bClose;
        #endregion

        #region Metodos

        #region Construtor
        /// <summary>
        /// The window settings are applied after InitializeComponent, so they replace the
        /// designer's values for Text and the form style.
        /// </summary>
        public FormGerarEtiquetas()
        {

            InitializeComponent();

            // KeyPreview lets FormGerarEtiquetas_KeyDown see Enter and F9 before the focused
            // control does.
            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Serviços - Correios";
            // MinimumSize is taken from the designer size before the window is maximized, so the
            // user cannot shrink the form below the layout that the anchors below assume.
            this.MinimumSize = new System.Drawing.Size(this.Width, this.Height);
            this.ControlBox = true;
            this.ShowInTaskbar = false;
            this.WindowState = FormWindowState.Maximized;
            //
            // Captura alteracões do tamanho
            //
            foreach (Control control in this.Controls)
            {
                // This if stands apart from the else-if chain below. A LinkLabel is also a Label,
                // so it first gets Left here and then Bottom|Right from the chain, and the later
                // value wins.
                if (control is Label)
                {
                    (control as Label).Anchor = AnchorStyles.Left;
                }
                // The chain gives each control type one resize rule: text boxes stretch sideways,
                // buttons stay at the bottom right and combo boxes stretch along the top.
                if (control is LinkLabel)
                {
                    (control as LinkLabel).Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
                }
                else
                    if (control is TextBox)
                {
                    (control as TextBox).Anchor = ((AnchorStyles.Left | AnchorStyles.Right));
                }
                else
                        if (control is Button)
                {
                    (control as Button).Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));
                }
                else
                            if (control is ComboBox)
                {
                    (control as ComboBox).Anchor = ((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
                }
            }

            // These assignments run after the loop, so for each named control they replace
            // whatever anchor the loop set. The final resize behaviour of the form is decided
            // here.
            lblTopLine.Anchor = ((AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right));
            lblLeftLine.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left));
            lblRightLine.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right));
            lblMiddleLineBottom.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
            lblBottomLine.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
            labelDe.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            dateTimePickerDe.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            labelAte.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            dateTimePickerAte.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            checkBoxEtiquetas.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            checkBoxPLPs.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            buttonFiltrar.Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
            // The list is anchored on all four sides, so it takes up all the extra space when the
            // form is maximized. The filter controls stay at the top left.
            listViewPedidos.Anchor = ((AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right));
            // The four action buttons stay on the bottom-left edge, together with the two lower
            // divider lines.
            buttonEtiqueta.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            ButtonImprimirEtiqueta.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            buttonFecharPLP.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            buttonImprimirPLP.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left));
            // F9 is the only button kept at the bottom right, so it stays in the corner at any
            // window size.
            F9Button.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Right));


        }
        #endregion
        #region CarregarDados
        /// <summary>
        /// Runs both queries on a pool thread so the UI thread stays free while the message window
        /// is shown. The order query and the product query get the same filter, and their results
        /// overwrite both table fields even when they come back empty.
        /// </summary>
        private async Task CarregarDados(clsServicosFiltro oSF)
        {
            Auxiliares.clsMensagem oMSG = null;

            try
            {
                // The message window is created before the try body, so the finally block can
                // close it whichever step fails.
                oMSG = new Auxiliares.clsMensagem();
                oMSG.Mensagem("Aguarde !");

                // The tables are assigned on the pool thread. They are read on the UI thread only
                // after this await completes, so both assignments have finished by then.
                await Task.Run(() =>
                {

                    oMSG.Display("Verificando Pedidos !");
                    // The order rows must be loaded first; the product rows are loaded with the
                    // same filter right after.
                    _dtDados = clsPublicas.PegaPedidosParaEtiqueta(_oAtivo, oSF);
                    //
                    oMSG.Display("Verificando Pedidos - Produtos !");
                    _dtDadosProdutos = clsPublicas.PegaPedidosProdutosParaEtiqueta(_oAtivo, oSF);

                });

                //
            }
            catch (Exception ex)
            {
                // Only the message text is kept; the inner exception and its stack are dropped.
                // Callers add their own prefixes, so a failed query reaches the user as
                // "buttonFiltrar_Click: \nCarregarDadosAsync: \nCarregarDados: \n" followed by the
                // original message.
                throw new Exception("CarregarDados: \n" + ex.Message);
            }
            finally
            {
                // The window is released and its task awaited before returning. This closes the
                // message window before DesenharTela opens its own.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
        #endregion
        #region CarregarDadosAsync
        /// <summary>
        /// Returns true only when both tables exist and each has at least one row. For example,
        /// orders found with no product rows give false, and so does a filter that matches nothing.
        /// </summary>
        private async Task<bool> CarregarDadosAsync(clsServicosFiltro oSF)
        {
            try
            {
                await CarregarDados(oSF);
                //
            }
            catch (Exception ex)
            {
                throw new Exception("CarregarDadosAsync: \n" + ex.Message);
            }

            // A null table counts as no data here instead of throwing, because the null checks
            // come before each Rows access.
            return _dtDados != null && _dtDados.Rows.Count > 0 &&
                _dtDadosProdutos != null && _dtDadosProdutos.Rows.Count > 0;
        }
        #endregion
        #region DesenharTela
        /// <summary>
        /// Rebuilds the whole list from _dtDados on every call. Rows are read on a pool thread, and
        /// each list item is created on the UI thread through Invoke.
        /// </summary>
        private async Task DesenharTela()
        {
            // These locals are shared by every loop pass. Invoke below runs synchronously, so each
            // row is drawn before the next pass overwrites them.
            decimal dVlrItens;
            decimal dVlrDescontos;
            decimal dVlrFrete;
            decimal dVlrVenda;

            // BeginUpdate comes before the try and EndUpdate is in finally, so painting always
            // resumes, even when building the rows throws.
            listViewPedidos.BeginUpdate();

            Auxiliares.clsMensagem oMSG = null;

            try
            {
                // Clear removes the columns as well as the items, so the column set below is added
                // again on every redraw and cannot pile up.
                listViewPedidos.Clear();
                //
                listViewPedidos.View = View.Details;
                listViewPedidos.LabelEdit = false;
                listViewPedidos.AllowColumnReorder = true;
                // With check boxes on, GetSelectedItens uses the checked items first and only
                // falls back to the highlighted rows when nothing is checked.
                listViewPedidos.CheckBoxes = true;
                listViewPedidos.FullRowSelect = true;
                listViewPedidos.GridLines = true;
                //
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Pedidos", Name = "ide_pedido", Width = 85, TextAlign = HorizontalAlignment.Left });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Dt Orcam", Name = "dta_orcamento_exibir", Width = 70, TextAlign = HorizontalAlignment.Center });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Orcamento", Name = "nro_orcamento", Width = 70, TextAlign = HorizontalAlignment.Left });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Vl Prod", Name = "vlr_itens", Width = 65, TextAlign = HorizontalAlignment.Right });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Qt Prod", Name = "qtd_produto", Width = 50, TextAlign = HorizontalAlignment.Right });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Dc Prod", Name = "vlr_descontos", Width = 55, TextAlign = HorizontalAlignment.Right });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Frete", Name = "vlr_frete", Width = 55, TextAlign = HorizontalAlignment.Right });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Total", Name = "vlr_venda", Width = 70, TextAlign = HorizontalAlignment.Right });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Transportadora", Name = "dsc_transportadora", Width = 190, TextAlign = HorizontalAlignment.Left });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Etiqueta", Name = "nro_track", Width = 105, TextAlign = HorizontalAlignment.Center });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "PLP", Name = "ide_plp", Width = 120, TextAlign = HorizontalAlignment.Left });
                // The four columns with width 0 are hidden but still hold data.
                // dados_transportadora joins the carrier code, service id, postal code and image
                // as "a|b|c|d|". Field 1 is used to match the config, field 2 is the service id
                // for labels and field 3 is the posting service code.
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Dados Transp", Name = "dados_transportadora", Width = 0, TextAlign = HorizontalAlignment.Left });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Dt Orc", Name = "dta_orcamento", Width = 0, TextAlign = HorizontalAlignment.Left });
                // This Name repeats the one on the third column. A lookup by that key returns the
                // earlier column, which holds the same text.
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Nr Orc", Name = "nro_orcamento", Width = 0, TextAlign = HorizontalAlignment.Left });
                listViewPedidos.Columns.Add(new System.Windows.Forms.ColumnHeader() { Text = "Nr Ecom", Name = "nro_ecommerce", Width = 0, TextAlign = HorizontalAlignment.Left });

                // Depends on CarregarDados having set _dtDados. With zero rows the list keeps only
                // its headers.
                if (_dtDados.Rows != null && _dtDados.Rows.Count > 0)
                {
                    //
                    Auxiliares.Publicas.enumeCommerce enum_eCommerce;
                    //
                    enum_eCommerce = Auxiliares.clsEnum.ToEnumFromString<Auxiliares.Publicas.enumeCommerce>(_oAtivo.Descricao);
                    // Only the two enum values listed here add rows. Any other value of
                    // _oAtivo.Descricao leaves the list with headers and no items.
                    switch (enum_eCommerce)
                    {
                        case Auxiliares.Publicas.enumeCommerce.Bling:
                        case Auxiliares.Publicas.enumeCommerce.VTEX:
                            {
                                string sIdeTransportadora;
                                int iPos = -1;

                                // A second message window is opened here only when rows will be
                                // drawn. The finally block closes it only when it was created.
                                oMSG = new Auxiliares.clsMensagem();
                                oMSG.Mensagem("Aguarde !");

                                // The row loop runs off the UI thread, so every touch of
                                // listViewPedidos inside it goes through Invoke.
                                await Task.Run(() =>
                                {

                                    foreach (DataRow oRow in _dtDados.Rows)
                                    {

                                        sIdeTransportadora = oRow["ide_transportadora"].ToString();
                                        //
                                        iPos = _lsCorreiosCfg.FindIndex(oItem => oItem.CodigoeCommerce == sIdeTransportadora);
                                        if (iPos > -1)
                                        {

                                            // A value that fails to parse leaves the out variable
                                            // at 0, so an empty or DBNull amount shows as zero
                                            // instead of throwing.
                                            decimal.TryParse(oRow["vlr_itens"].ToString(), out dVlrItens);
                                            decimal.TryParse(oRow["vlr_descontos"].ToString(), out dVlrDescontos);
                                            decimal.TryParse(oRow["vlr_frete"].ToString(), out dVlrFrete);
                                            decimal.TryParse(oRow["vlr_venda"].ToString(), out dVlrVenda);

                                            // Invoke blocks the pool thread until the delegate has
                                            // run on the UI thread, so oRow, iPos and the four
                                            // amounts still hold this row's values when the item
                                            // is built.
                                            this.Invoke(new MethodInvoker(delegate ()
                                            {

                                                // Fifteen values, one for each column added above
                                                // and in the same order. dta_orcamento is cast
                                                // straight to DateTime, so a DBNull date throws and
                                                // stops the redraw.
                                                listViewPedidos.Items.Add(new ListViewItem((new string[] {
                                                oRow["ide_pedido"].ToString(),
                                                Auxiliares.Publicas.objDATA.DToC((DateTime)oRow["dta_orcamento"]),
                                                oRow["nro_orcamento"].ToString(),
                                                Auxiliares.Publicas.objAUX.FormatDec(dVlrItens.ToString(),2,true),
                                                Auxiliares.Publicas.objAUX.FormatDec(oRow["qtd_produto"].ToString(),0,true),
                                                Auxiliares.Publicas.objAUX.FormatDec(dVlrDescontos.ToString(),2,true),
                                                Auxiliares.Publicas.objAUX.FormatDec(dVlrFrete.ToString(),2,true),
                                                Auxiliares.Publicas.objAUX.FormatDec(dVlrVenda.ToString(),2,true),
                                                _lsCorreiosCfg[iPos].NomeCorreios.ToString(),
                                                oRow["nro_track"].ToString(),
                                                oRow["ide_plp"].ToString(),
                                                oRow["ide_transportadora"].ToString() + "|" + _lsCorreiosCfg[iPos].idServicoCorreios.ToString() + "|" + _lsCorreiosCfg[iPos].CodigoCorreios.ToString() + "|" + _lsCorreiosCfg[iPos].ImagemCorreios.ToString() + "|",
                                                Auxiliares.Publicas.objDATA.DToST((DateTime)oRow["dta_orcamento"],false),
                                                oRow["nro_orcamento"].ToString(),
                                                oRow["nro_ecommerce"].ToString()
                                                })));
                                                //
                                                if (Auxiliares.Publicas.objAUX.GetValueDBNull(oRow["cod_cliente"],"").ToString() == string.Empty)
                                                {
                                                    // The last added item is this row's, because items
                                                    // are added one at a time on the UI thread. Red
                                                    // marks an order with no cod_cliente, and
                                                    // GerarEtiquetas skips red items, so such an order
                                                    // gets no label until it has a customer code.
                                                    listViewPedidos.Items[listViewPedidos.Items.Count - 1].ForeColor = Color.Red;
                                                }
                                            }));
                                        }
                                    }

                                });
                            }
                            break;
                    }
                }

                //
            }
            catch (Exception)
            {
                // The rethrow keeps the original stack, and the finally block still restores
                // painting and closes the message window.
                throw;
            }
            finally
            {
                // This runs on the UI thread after the await, after every Invoke has finished, so
                // no item is still waiting to be added.
                listViewPedidos.EndUpdate();
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
        #endregion
        #region DigitoValidadosCEP
        /// <summary>
        /// Strips dashes and dots, adds up the digits and returns how much is needed to reach the
        /// next multiple of ten. Null or empty input returns 0. Any other non-digit makes int.Parse
        /// throw FormatException, which is rethrown to the label printing code.
        /// </summary>
        private int DigitoValidadosCEP(string sCEP)
        {
            int iResult = 0;
            //
            if (!String.IsNullOrEmpty(sCEP))
            {
                //
                sCEP = sCEP.Replace("-", "").Replace(".", "");
                //
                int Add = 0;
                try
                {
                    for (int i = 0; i <= sCEP.Length - 1; i++)
                    {
                        // Each character is parsed on its own, so for "12345-678" the loop sees
                        // the eight digits 1 to 8 after the dash is removed.
                        Add = Add + int.Parse(sCEP.Substring(i, 1));
                    }

                    // For the digit sum 36: ((36-1)/10+1)*10-36 = (3+1)*10-36 = 4. A sum of 20
                    // gives 0. A sum of 0 gives 10, because -1/10 truncates to 0 in integer
                    // division.
                    iResult = (((Add - 1) / 10 + 1) * 10) - Add;
                }
                catch (Exception)
                {
                    throw;
                }
            }

            return iResult;

        }
        #endregion
        #region FecharPLP
        /// <summary>
        /// Builds one posting document: a sender block from drEmpresa, plus one object for each
        /// given item that has a tracking code and no PLP. It then serializes the document, checks
        /// it against the XSD when that file is present, and sends it with a time-based id and the
        /// label list through oCorreios.FecharPLP. The database is updated only when a positive PLP
        /// id comes back.
        /// </summary>
        private async Task FecharPLP(IEnumerable<ListViewItem> oIListView)
        {
            clsCorreios.clsCorreios oCorreios = null;

            clsCorreios.Classes.XML.correioslog oCorreioLog = null;

            List<clsCorreios.Classes.XML.objeto_postal> oObjetoPostal = null;

            Auxiliares.clsMensagem oMSG = null;

            List<string> lstEtiquetas = null;

            // Holds one additional-service code, 25. Its ToArray result is given to every postal
            // object in this document.
            List<short> oCodigoServicoAdiciona = new List<short>();

            DataRow[] rowsSel = null;

            string sCodAdm, sTelefone, sTelefoneCel, sNumEndereco, sNF, sNroEtiqueta, sIdePedido, sDadosTransportador;

            int iDDD;

            decimal dPeso;

            // Starts at -1 and is replaced by the time-derived id before the document is built.
            long idPlp = -1;

            sbyte iDitetoria = 0;

            sDadosTransportador = String.Empty;

            try
            {
                if (oIListView != null)
                {
                    //
                    oMSG = new Auxiliares.clsMensagem();
                    oMSG.Mensagem("Verificando dados PLP !");
                    // A 100 ms wait on a pool thread. The UI thread stays free during the wait,
                    // before the synchronous building work below starts.
                    await Task.Run(() =>
                    {
                        System.Threading.Thread.Sleep(100);
                    });
                    //
                    oCorreios = new clsCorreios.clsCorreios(this);
                    //
                    oCorreios.Integracao = clsCorreios.Classes.clsPublicas.enumIntegracoes.viaSIGEP;
                    //
                    idPlp = -1;
                    sDadosTransportador = String.Empty;
                    //
                    oCodigoServicoAdiciona.Add(25);
                    // Removes spaces and colons from the DToST timestamp and takes ten characters
                    // from index 2, so the id changes with the current time. The Substring throws
                    // if the cleaned text is shorter than 12 characters.
                    idPlp = Auxiliares.Publicas.objAUX.IXROVELStrToInt64(eCommerce._oData.DToST(DateTime.Now, false).Replace(" ", "").Replace(":", "").Substring(2, 10));
                    //
                    sbyte.TryParse(_oAtivo.oDadosCorreio.NumeroDiretoria, out iDitetoria);
                    //
                    sCodAdm = "";
                    //
                    oCorreioLog = new clsCorreios.Classes.XML.correioslog();
                    oCorreioLog.tipo_arquivo = clsCorreios.Classes.XML.tipo_arquivo.Postagem;
                    // The version and file type are fixed for every document. The plp block is
                    // sent empty except for the posting card.
                    oCorreioLog.versao_arquivo = 2.3M;
                    oCorreioLog.plp = new clsCorreios.Classes.XML.plp {
                        id_plp = "",
                        valor_global = "",
                        mcu_unidade_postagem = "",
                        nome_unidade_postagem = "",
                        cartao_postagem = _oAtivo.oDadosCorreio.CartaoPostagem
                    };
                    sNumEndereco = Auxiliares.Publicas.drEmpresa["nro_imovel"].ToString();
                    // "S/N", "SN" and "0" all become "SN". Other house numbers such as "120" are
                    // sent as they are.
                    if (sNumEndereco.Replace("/", "") == "SN" || sNumEndereco == "0")
                    {
                        sNumEndereco = "SN";
                    }
                    // The area code is parsed to an int and padded to two digits, so "5" becomes
                    // "05" and "11" stays "11". A value of 0 or less adds no prefix to the phone.
                    sTelefone = Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["nro_ddd"],"").ToString().Trim();
                    iDDD = Auxiliares.Publicas.objAUX.IXROVELStrToInt(sTelefone);
                    //
                    oCorreioLog.remetente = new clsCorreios.Classes.XML.remetente
                    {
                        numero_contrato = _oAtivo.oDadosCorreio.IdContrato,
                        numero_diretoria = iDitetoria,
                        codigo_administrativo = _oAtivo.oDadosCorreio.CodigoAdministrativo,
                        nome_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["dsc_razao_social"].ToString()),
                        cpf_cnpj_remetente = Auxiliares.Publicas.drEmpresa["nro_cnpj"].ToString(),
                        logradouro_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["dsc_endereco"].ToString()),
                        numero_remetente = sNumEndereco,
                        complemento_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["dsc_complemento"].ToString().Trim()),
                        bairro_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["dsc_bairro"].ToString()),
                        cep_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["nro_cep"].ToString().Replace(" ","")
                        .Replace(".","").Replace("-","")),
                        cidade_remetente = clsPublicas.StringToCData(Auxiliares.Publicas.drEmpresa["dsc_municipio"].ToString()),
                        uf_remetente = Auxiliares.clsEnum.ToEnumFromString<clsCorreios.Classes.XML.uf_remetente>(Auxiliares.Publicas.drEmpresa["uf"].ToString()),
                        telefone_remetente = clsPublicas.StringToCData((iDDD <= 0 ? "" : iDDD.ToString().PadLeft(2, '0')) + Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["nro_telefone"] ,"").ToString().Trim()),
                        fax_remetente = clsPublicas.StringToCData(""),
                        email_remetente = clsPublicas.StringToCData( Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa["dsc_email"],"").ToString().Trim()),
                        celular_remetente = clsPublicas.StringToCData(""),
                        ciencia_conteudo_proibido = "S"
                    };
                    //
                    oCorreioLog.forma_pagamento = "";
                    //
                    foreach (var item in oIListView)
                    {
                        if (item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text != String.Empty &&
                            item.SubItems[listViewPedidos.Columns["ide_plp"].Index].Text == String.Empty)
                        {

                            // The pipe-joined string DesenharTela stored in the hidden column.
                            // Field 3 is the postal code from the carrier config and becomes
                            // codigo_servico_postagem.
                            sDadosTransportador = item.SubItems[listViewPedidos.Columns["dados_transportadora"].Index].Text;
                            sDadosTransportador = Auxiliares.Publicas.objSTR.RetString(sDadosTransportador, "|", 3);
                            //
                            sIdePedido = item.SubItems[listViewPedidos.Columns["ide_pedido"].Index].Text;
                            //
                            rowsSel = _dtDados.Select("ide_pedido = " + Auxiliares.Publicas.objSTR.QuotedStr(  sIdePedido,true));
                            //
                            GetProdutosPedido(sIdePedido);
                            //
                            sTelefone = "";
                            sTelefoneCel = "";
                            //
                            sTelefone = Auxiliares.Publicas.objAUX.GetValueDBNull(rowsSel[0]["nro_ddd"], "").ToString().Trim();
                            // The recipient's area code is parsed the same way as the sender's. It
                            // prefixes the landline always, and the mobile only when the mobile
                            // number is short.
                            iDDD = Auxiliares.Publicas.objAUX.IXROVELStrToInt(sTelefone);
                            //
                            sTelefone = (iDDD <= 0 ? "" : iDDD.ToString().PadLeft(2, '0')) + rowsSel[0]["nro_fone"].ToString();
                            //
                            sTelefoneCel = rowsSel[0]["nro_celular"].ToString().Trim();
                            // A mobile number under 10 characters gets the area code in front, so
                            // "987654321" with area code 11 becomes "11987654321". Numbers of 10
                            // or more characters are taken as already having it.
                            if (sTelefoneCel != string.Empty && sTelefoneCel.Length < 10)
                                sTelefoneCel = (iDDD <= 0 ? "" : iDDD.ToString().PadLeft(2, '0')) + sTelefoneCel;

                            // The recipient's house number gets the same "SN" rule as the sender's
                            // above.
                            sNumEndereco = rowsSel[0]["nro_imovel"].ToString();
                            if (sNumEndereco.Replace("/", "") == "SN" || sNumEndereco == "0")
                            {
                                sNumEndereco = "SN";
                            }

                            // The invoice number falls back from nro_nota to nro_controle to coo.
                            // If all three are empty, the field is sent empty.
                            sNF = rowsSel[0]["nro_nota"].ToString();
                            if (sNF == String.Empty)
                            {
                                sNF = rowsSel[0]["nro_controle"].ToString();
                            }
                            if (sNF == String.Empty)
                            {
                                sNF = rowsSel[0]["coo"].ToString();
                            }

                            // The code shown in the list is sent as numero_etiqueta unchanged. The
                            // label list further down gets the same code with one character
                            // removed.
                            sNroEtiqueta = item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text;
                            //
                            dPeso = (decimal)rowsSel[0]["qtd_peso"];
                            //
                            if (dPeso < 99)
                            {
                                // qtd_peso must be a non-null decimal or the unboxing cast above
                                // throws. Values under 99 are multiplied by 1000 and others are
                                // kept, so 0.3505 becomes 350.5 and 150 stays 150.
                                dPeso = dPeso * 1000;
                            }
                            // Rounds up to a whole number before the int cast, so 350.5 is sent as
                            // "351".
                            dPeso = Math.Ceiling(dPeso);

                            //
                            if (oObjetoPostal == null)
                            {
                                // Created lazily, so it stays null when no item qualifies. The
                                // serialization below checks for that.
                                oObjetoPostal = new List<clsCorreios.Classes.XML.objeto_postal>();
                            }
                            //
                            oObjetoPostal.Add(new clsCorreios.Classes.XML.objeto_postal());
                            // Each object gets fresh sub-objects. Every following line fills the
                            // object just added through index Count - 1.
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario = new clsCorreios.Classes.XML.destinatario();
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional = new clsCorreios.Classes.XML.nacional();
                            oObjetoPostal[oObjetoPostal.Count - 1].servico_adicional = new clsCorreios.Classes.XML.servico_adicional();
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto = new clsCorreios.Classes.XML.dimensao_objeto();
                            oObjetoPostal[oObjetoPostal.Count - 1].numero_etiqueta = sNroEtiqueta;
                            oObjetoPostal[oObjetoPostal.Count - 1].codigo_objeto_cliente = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].codigo_servico_postagem = sDadosTransportador;
                            // The cubage, return and restriction fields are fixed for every
                            // object.
                            oObjetoPostal[oObjetoPostal.Count - 1].cubagem = "0,00";
                            oObjetoPostal[oObjetoPostal.Count - 1].peso = ((int)dPeso).ToString();
                            oObjetoPostal[oObjetoPostal.Count - 1].rt1 = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].rt2 = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].restricao_anac = "";
                            //
                            #region destino
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.nome_destinatario = clsPublicas.StringToCData(rowsSel[0]["razao_social"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.cpf_cnpj_destinatario = rowsSel[0]["cnpj_cpf"].ToString();
                            //
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.telefone_destinatario = clsPublicas.StringToCData(sTelefone);
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.celular_destinatario = clsPublicas.StringToCData(sTelefoneCel);
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.email_destinatario = clsPublicas.StringToCData("");
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.logradouro_destinatario = clsPublicas.StringToCData(rowsSel[0]["nome_logradouro"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.complemento_destinatario = clsPublicas.StringToCData(rowsSel[0]["complemento"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].destinatario.numero_end_destinatario = sNumEndereco;

                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.bairro_destinatario = clsPublicas.StringToCData(rowsSel[0]["bairro"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.cidade_destinatario = clsPublicas.StringToCData(rowsSel[0]["municipio"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.uf_destinatario = Auxiliares.clsEnum.ToEnumFromString<clsCorreios.Classes.XML.uf_destinatario>(rowsSel[0]["uf"].ToString());
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.cep_destinatario = clsPublicas.StringToCData(rowsSel[0]["nro_cep"].ToString().Replace(" ","")
                                .Replace("-","").Replace(".",""));
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.codigo_usuario_postal = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.centro_custo_cliente = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.numero_nota_fiscal = sNF;
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.serie_nota_fiscal = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.valor_nota_fiscal = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.natureza_nota_fiscal = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.descricao_objeto = clsPublicas.StringToCData("");
                            // The amounts in this document are written with a comma as the decimal
                            // separator, as text.
                            oObjetoPostal[oObjetoPostal.Count - 1].nacional.valor_a_cobrar = "0,0";

                            oObjetoPostal[oObjetoPostal.Count - 1].servico_adicional.codigo_servico_adicional = oCodigoServicoAdiciona.ToArray();
                            oObjetoPostal[oObjetoPostal.Count - 1].servico_adicional.valor_declarado = "0,00";
                            // The literal 002 is the integer 2, the same object type for every
                            // order.
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.tipo_objeto = 002;
                            // DimensoesEmbalagem is split on "x" into height, width and length,
                            // then each part is formatted with no decimals. For example,
                            // "10x20x30" gives 10, 20 and 30 for every order in the document.
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_altura = Auxiliares.Publicas.objSTR.RetString(_oAtivo.oDadosCorreio.DimensoesEmbalagem, "x", 1);
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_largura = Auxiliares.Publicas.objSTR.RetString(_oAtivo.oDadosCorreio.DimensoesEmbalagem, "x", 2);
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_comprimento = Auxiliares.Publicas.objSTR.RetString(_oAtivo.oDadosCorreio.DimensoesEmbalagem, "x", 3);
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_altura = Auxiliares.Publicas.objAUX.FormatDec(oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_altura, 0, true);
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_largura = Auxiliares.Publicas.objAUX.FormatDec(oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_largura, 0, true);
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_comprimento = Auxiliares.Publicas.objAUX.FormatDec(oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_comprimento, 0, true);
                            // The diameter is always "5", whatever the package dimensions.
                            oObjetoPostal[oObjetoPostal.Count - 1].dimensao_objeto.dimensao_diametro = "5";
                            oObjetoPostal[oObjetoPostal.Count - 1].data_postagem_sara = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].numero_comprovante_postagem = "";
                            oObjetoPostal[oObjetoPostal.Count - 1].valor_cobrado = "";

                            //
                            if (lstEtiquetas == null)
                            {
                                lstEtiquetas = new List<string>();
                            }
                            // Remove(10, 1) drops the character at index 10, so "AB123456789CD"
                            // becomes "AB12345678CD". Codes shorter than 11 characters throw. This
                            // list has the same order as the postal objects.
                            lstEtiquetas.Add(sNroEtiqueta.Remove(10, 1));

                            #endregion
                        }
                    }
                    // Serialization runs only when at least one object was built; otherwise
                    // sCodAdm stays empty before the XML declaration is added.
                    if (oObjetoPostal != null && oObjetoPostal.Count > 0)
                    {
                        oCorreioLog.objeto_postal = oObjetoPostal.ToArray();
                        sCodAdm = oXMLClass.GerarClassToXML<clsCorreios.Classes.XML.correioslog>(oCorreioLog);
                    }
                    //
                    // Necessário para validação correta da String XSD
                    //
                    sCodAdm = @"<?xml version=""1.0"" encoding=""ISO-8859-1""?>" + sCodAdm;
                    //
                    if (File.Exists("SIGEPWEB_VALIDADOR_XML_V2.XSD"))
                    {
                        // Validation happens only when the XSD is in the working directory. The
                        // XML is written to sigep_xml_plp.xml, which is overwritten on each run
                        // and kept on disk, and then read back for checking.
                        File.WriteAllText("sigep_xml_plp.xml", sCodAdm);
                        //
                        Validando_XML.ValidacaoXML oValidaXML = new Validando_XML.ValidacaoXML();
                        oValidaXML.ValidarXml(File.ReadAllText("sigep_xml_plp.xml"), "SIGEPWEB_VALIDADOR_XML_V2.XSD", null);
                        //
                        if (oValidaXML.Mensagem != null)
                        {
                            // Any messages from the validator mean the document failed the schema.
                            // They are joined with new lines and thrown, so oCorreios.FecharPLP is
                            // not called for that document.
                            throw new Exception(String.Join("\n", oValidaXML.Mensagem));
                        }
                    }

                    //
                    oMSG.Display("Fechando PLP !");

                    //
                    long iPLPId = await oCorreios.FecharPLP(new clsCorreios.DadosCorreios()
                    {
                        CartaoPostagem = _oAtivo.oDadosCorreio.CartaoPostagem,
                        CNPJEmitente = "",
                        CodigoAdministrativo = _oAtivo.oDadosCorreio.CodigoAdministrativo,
                        IdContrato = _oAtivo.oDadosCorreio.IdContrato,
                        IdServico = 0,
                        Senha = _oAtivo.oDadosCorreio.Senha,
                        URL = _oAtivo.oDadosCorreio.URL,
                        Usuario = _oAtivo.oDadosCorreio.Usuario
                    }, idPlp, lstEtiquetas.ToArray(), sCodAdm);

                    // Only a positive id updates the database. A return of 0 or less leaves the
                    // rows as they were and shows no message.
                    if (iPLPId > 0)
                    {
                        //
                        // Atualizar banco de dados
                        //
                        clsPublicas.AtualizarPLPBase(_oEcommerce, _oAtivo, listViewPedidos.Columns, oIListView, iPLPId, null);
                    }

                }
            }
            catch (Exception ex)
            {
                // The message window is closed before the wrapped exception goes up, so it is gone
                // before the caller shows the error.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
                // Adds this method's name in front of the message; FecharPLPAsync and the button
                // handler add theirs in turn.
                throw new Exception("FecharPLP: \n" + ex.Message);
            }
            finally
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }
        #endregion
        #region FecharPLPAsync 
        /// <summary>
        /// Asks for confirmation once, at the first selected item that has a tracking code and no
        /// PLP. It then hands every selected item to FecharPLP, which applies the same test again.
        /// Nothing happens, with no message, when GetSelectedItens returns null.
        /// </summary>
        private async Task FecharPLPAsync()
        {
            try
            {
                IEnumerable<ListViewItem> oIListView = GetSelectedItens();
                //
                if (oIListView != null)
                {
                    // iCont stays -1 when no item qualifies, becomes -2 when the user says no, and
                    // becomes 0 when the user confirms. Only 0 goes on to FecharPLP.
                    int iCont = -1;
                    //
                    foreach (var item in oIListView)
                    {
                        if (item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text != String.Empty &&
                            item.SubItems[listViewPedidos.Columns["ide_plp"].Index].Text == String.Empty)
                        {
                            // The default button is the second one, so pressing Enter on the
                            // question does not close a PLP.
                            if (MessageBox.Show(this, "Fechar PLP dos Pedidos Selecionados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
                            {
                                iCont = -2;
                                break;
                            }

                            iCont = 0;
                            break;
                        }
                    }
                    // The notice appears only when the selection held no item that qualifies. A
                    // refusal closes the question without any message.
                    if (iCont == -1)
                    {
                        MessageBox.Show("Nenhuma PLP a ser Gerada !");
                    }
                    //
                    if (iCont > -1)
                    {
                        await FecharPLP(oIListView);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("FecharPLPAsync: \n" + ex.Message);
            }
        }
        #endregion
        #region GerarEtiquetas
        /// <summary>
        /// Declared async void, so no caller can await it or catch its errors; failures are shown
        /// here. Selected items are grouped by service id, labels are requested per group, a check
        /// digit is added to each code and the codes are stored through AtualizarEtiquetaBase.
        /// </summary>
        private async void GerarEtiquetas()
        {
            long lidServico;

            int iPos = -1;

            List<clsCorreios.ServicosEtiquetasPLP> oServicosEtiquetas = null;

            Auxiliares.clsMensagem oMSG = null;

            string sDadosTransportador;

            try
            {
                
                IEnumerable<ListViewItem> oIListView = GetSelectedItens();
                //
                if (oIListView != null)
                {
                    // Only items with no tracking code and not painted red are counted. Orders
                    // that already have a label, or have no customer code, add nothing.
                    foreach (var item in oIListView)
                    {
                        //
                        // Não gerar novas etiquetas caso o pedido possua produtos sem vinculos
                        //
                        if (item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text == String.Empty && item.ForeColor != Color.Red)
                        {
                            //
                            sDadosTransportador = item.SubItems[listViewPedidos.Columns["dados_transportadora"].Index].Text;
                            // Field 2 of the hidden column is the service id from the carrier
                            // config. If it does not parse, TryParse leaves 0, and those items are
                            // grouped under service 0.
                            sDadosTransportador = Auxiliares.Publicas.objSTR.RetString(sDadosTransportador, "|", 2);
                            //
                            lidServico = 0;
                            long.TryParse(sDadosTransportador, out lidServico);
                            //
                            if (oServicosEtiquetas == null)
                            {
                                oServicosEtiquetas = new List<clsCorreios.ServicosEtiquetasPLP>();
                            }
                            //
                            iPos = oServicosEtiquetas.FindIndex(oItemSrv => oItemSrv.lidServico == lidServico);
                            if (iPos < 0)
                            {
                                oServicosEtiquetas.Add(new clsCorreios.ServicosEtiquetasPLP());
                                iPos = oServicosEtiquetas.Count - 1;
                            }
                            //
                            oServicosEtiquetas[iPos].lidServico = lidServico;
                            // The new entry starts from the type's default count, and each
                            // matching item adds one to it.
                            oServicosEtiquetas[iPos].iQtdEtiquetas = oServicosEtiquetas[iPos].iQtdEtiquetas + 1;
                        }
                    }
                    //
                    if (oServicosEtiquetas != null && oServicosEtiquetas.Count > 0)
                    {
                        //
                        oMSG = new Auxiliares.clsMensagem();
                        // The message window is opened only when there is at least one label to
                        // request.
                        oMSG.Mensagem("Aguarde ! Gerando Etiqueta");
                        await Task.Run(() =>
                        {
                            System.Threading.Thread.Sleep(100);
                        });
                        //
                        clsCorreios.clsCorreios oCorreios = new clsCorreios.clsCorreios(this);
                        //
                        oCorreios.Integracao = clsCorreios.Classes.clsPublicas.enumIntegracoes.viaSIGEP;
                        //
                        string sCNPJEmitente;
                        //
                        if (_oAtivo.oDadosCorreio.CartaoPostagem == "CARTAO_POSTAGEM_PLACEHOLDER" && _oAtivo.oDadosCorreio.Senha == "SENHA_PLACEHOLDER")
                        {
                            // When the card and password both equal this first fixed pair, a fixed
                            // CNPJ is sent instead of the company's.
                            sCNPJEmitente = "00000000000000";
                        }
                        else if (_oAtivo.oDadosCorreio.CartaoPostagem == "0067599079" && _oAtivo.oDadosCorreio.Senha == "sigep")
                        {
                            // The second fixed pair of card and password gets its own fixed CNPJ.
                            sCNPJEmitente = "34028316000103";
                        }
                        else
                        {
                            // Any other credentials send the company's own CNPJ from drEmpresa.
                            sCNPJEmitente = Auxiliares.Publicas.drEmpresa["NRO_CNPJ"].ToString();
                        }

                        //
                        foreach (var oSRV in oServicosEtiquetas)
                        {

                            // One request per service group, awaited in turn. The result is a
                            // comma-separated string of codes. A null or empty result skips
                            // storing for that group, with no message.
                            oSRV.sEtiquetasGeradas = await oCorreios.GetEtiquetas(new clsCorreios.DadosCorreios()
                            {
                                CartaoPostagem = _oAtivo.oDadosCorreio.CartaoPostagem,
                                CNPJEmitente = sCNPJEmitente,
                                CodigoAdministrativo = _oAtivo.oDadosCorreio.CodigoAdministrativo,
                                IdContrato = _oAtivo.oDadosCorreio.IdContrato,
                                IdServico = oSRV.lidServico,
                                Senha = _oAtivo.oDadosCorreio.Senha,
                                URL = _oAtivo.oDadosCorreio.URL,
                                Usuario = _oAtivo.oDadosCorreio.Usuario
                            }, oSRV.iQtdEtiquetas);

                            //
                            if (!String.IsNullOrEmpty(oSRV.sEtiquetasGeradas))
                            {
                                //
                                // Gera verificador das etiquetas
                                //
                                oMSG.Display("Aguarde ! Gerando Digito Verificador");

                                // The split is taken before the loop, so the replacements inside
                                // do not change what is iterated. Each trimmed code is swapped in
                                // the whole string for its form with a check digit, and blank
                                // pieces are skipped.
                                foreach (var item in oSRV.sEtiquetasGeradas.Split(','))
                                {
                                    sDadosTransportador = item.Trim();
                                    //
                                    if (sDadosTransportador != String.Empty)
                                    {
                                        oSRV.sEtiquetasGeradas = oSRV.sEtiquetasGeradas.Replace(item, oCorreios.geraEtiquetaComDigitoVerificador(sDadosTransportador));
                                    }
                                }
                                //
                                // Atualizar banco de dados
                                //
                                oMSG.Display("Aguarde ! Armazenando Etiquetas");

                                // Receives every selected item and the whole group. Which order
                                // gets which code is decided inside AtualizarEtiquetaBase, once
                                // per service group.
                                clsPublicas.AtualizarEtiquetaBase(_oEcommerce, _oAtivo, listViewPedidos.Columns, oIListView, oSRV, "D");

                            }

                        }
                    }
                    else
                    {
                        // Shown when something is selected but no item needs a new label.
                        MessageBox.Show("Nenhuma Etiqueta a ser Gerada !");
                    }
                }
                else
                {
                    MessageBox.Show("Selecione o Pedido !");
                }

            }
            catch (Exception ex)
            {
                // The message window is closed before the error box, so the two do not show at the
                // same time.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
                MessageBox.Show(this, "GerarEtiquetas: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

        }
        #endregion
        #region GetSelectedItens
        /// <summary>
        /// Returns the checked items when any are checked, otherwise the highlighted rows,
        /// otherwise null. Checking a single box makes the highlight count for nothing.
        /// </summary>
        private IEnumerable<ListViewItem> GetSelectedItens()
        {
            IEnumerable<ListViewItem> oItemChecked = null;
            //
            oItemChecked = listViewPedidos.CheckedItems.OfType<ListViewItem>();
            //
            if (oItemChecked != null && oItemChecked.Count() < 1)
            {
                // OfType is lazy, so each enumeration reads the live collection. Count() here runs
                // one full pass, and later loops read the selection as it is at that moment.
                oItemChecked = null;
                //
                if (listViewPedidos.SelectedItems.Count > 0)
                {
                    oItemChecked = listViewPedidos.SelectedItems.OfType<ListViewItem>();
                }
            }

            return oItemChecked;
        }
        #endregion
        #region GetProdutosPedido
        /// <summary>
        /// Returns the product rows whose ide_pedido equals the given id, or an empty array when
        /// none match. The id goes between single quotes in the filter expression.
        /// </summary>
        private DataRow[] GetProdutosPedido(string sIdePedido)
        {
            return _dtDadosProdutos.Select("ide_pedido = '" + sIdePedido + "'");
        }
        #endregion
        #region ImageToByteArray
        /// <summary>
        /// Saves the image into memory as BMP and returns the bytes, or null for a null image. The
        /// stream is disposed once the array is copied out.
        /// </summary>
        private byte[] ImageToByteArray(Image imgFigura)
        {
            byte[] bImage = null;
            if (imgFigura != null)
            {
                using (MemoryStream ms = new MemoryStream())
                {
                    imgFigura.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
                    bImage = ms.ToArray();
                }
            }
            //
            return bImage;
        }
        #endregion
        #region FileImageToByteArray
        /// <summary>
        /// A relative name is resolved against the working directory. A missing file gives null
        /// instead of throwing.
        /// </summary>
        private byte[] FileImageToByteArray(string sFile)
        {
            byte[] bImage = null;
            if (System.IO.File.Exists(sFile))
            {
                bImage = System.IO.File.ReadAllBytes(sFile);
            }
            //
            return bImage;
        }
        #endregion
        #region PutServicosFiltro
        /// <summary>
        /// Takes the filter by ref, so a null field is replaced by a new instance the caller keeps.
        /// The time of day on the pickers is ignored: the range runs from 00:00:00 on the From date
        /// to 23:59:59 on the To date.
        /// </summary>
        private void PutServicosFiltro(ref clsServicosFiltro oSF)
        {
            if (oSF == null)
            {
                oSF = new clsServicosFiltro();
            }

            // The date goes to text with DToS, a fixed time is added, and SToDT turns it back into
            // a DateTime.
            string sData = Auxiliares.Publicas.objDATA.DToS(dateTimePickerDe.Value) + " 00:00:00";
            oSF.De = Auxiliares.Publicas.objDATA.SToDT(sData);

            sData = Auxiliares.Publicas.objDATA.DToS(dateTimePickerAte.Value) + " 23:59:59";
            oSF.Ate = Auxiliares.Publicas.objDATA.SToDT(sData);

            // Each box switches between a not-empty and an empty comparison fragment. There is no
            // state that drops the condition, so with both boxes clear only orders with no
            // tracking code and no PLP match.
            oSF.FiltroTracks = (checkBoxEtiquetas.Checked ? " <> ''" : " = ''");
            oSF.FiltroPLPs = (checkBoxPLPs.Checked ? " <> ''" : " = ''");
        }
        #endregion
        #region VerificarSelItens
        private bool VerificarSelItens(string sFuncao, ListView.CheckedListViewItemCollection oSel)
        {
            bool bResult = false;
            //
            if (sFuncao == "E")
            {
                foreach (var col in oSel)
                {
                    foreach (var row in (col as ListViewItem).SubItems)
                    {
                        if ((row as ListViewItem.ListViewSubItem).Name == "ide_tranpostadora")
                        {
                        }
                    }
                }
            }

            return bResult;
        }
        #endregion
        #endregion
        #region Eventos

        #region Eventos Form
        #region buttonEtiqueta_Click
        /// <summary>
        /// GerarEtiquetas is async void and handles its own errors. This try sees only exceptions
        /// thrown before its first await.
        /// </summary>
        private void buttonEtiqueta_Click(object sender, EventArgs e)
        {
            try
            {

                GerarEtiquetas();

            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "buttonEtiqueta_Click: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
        #region buttonFecharPLP_Click
        /// <summary>
        /// Awaits the whole flow. Any wrapped error from FecharPLPAsync arrives here and is shown
        /// without an icon.
        /// </summary>
        private async void buttonFecharPLP_Click(object sender, EventArgs e)
        {
            try
            {
                await FecharPLPAsync();
            }
            catch (Exception ex)
            {
                MessageBox.Show("buttonFecharPLP_Click: \n" + ex.Message);
            }
        }
        #endregion
        #region buttonFiltrar_Click
        /// <summary>
        /// Reads the current filter, then loads, then redraws. If the load throws, DesenharTela is
        /// skipped and the list keeps its earlier rows.
        /// </summary>
        private async void buttonFiltrar_Click(object sender, EventArgs e)
        {
            try
            {
                PutServicosFiltro(ref oServicosFiltro);

                await CarregarDadosAsync(oServicosFiltro);

                await DesenharTela();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "buttonFiltrar_Click: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
        #region ButtonImprimir_Click
        /// <summary>
        /// Builds one label entry for each selected item that has a tracking code and a carrier
        /// found in the config. The entries are collected in one report form, which is shown once
        /// and disposed in finally. Selected items that do not qualify are skipped with no message.
        /// </summary>
        private async void ButtonImprimir_Click(object sender, EventArgs e)
        {
            string sIdeTransportadora;
            //
            Auxiliares.clsMensagem oMSG = null;
            FormRelatorios oFormRel = null;

            // A single barcode generator is made for the whole print run and used for every label.
            clsBarrasQrCode.BarrasQrCode oQrCode = new clsBarrasQrCode.BarrasQrCode();

            DataRow[] rowsSel = null;

            int iPos = -1;
            try
            {

                IEnumerable<ListViewItem> oIListView = GetSelectedItens();
                //
                if (oIListView != null)
                {
                    //
                    oMSG = new Auxiliares.clsMensagem();
                    oMSG.Mensagem("Aguarde !");
                    await Task.Run(() =>
                    {
                        System.Threading.Thread.Sleep(100);
                    });
                    //
                    sIdeTransportadora = "";
                    //
                    string sIdePedido;
                    //
                    string sNroCompra = "", sEnderecoEmit, sNumEndEmit, sComplEmit, sNumEndereco, sCompl, sTelefone, sIdePedidoTran;
                    //
                    decimal dPeso;
                    long clngIdePedidoTran;
                    int iPosEtiqueta;
                    //
                    sComplEmit = Auxiliares.Publicas.drEmpresa["dsc_complemento"].ToString().Trim();
                    sNumEndEmit = Auxiliares.Publicas.drEmpresa["nro_imovel"].ToString();
                    // The sender's "S/N" or "0" is cleared here. The label prints it as "SN", and
                    // the scan code pads it to zeros.
                    if (sNumEndEmit.Replace("/", "") == "SN" || sNumEndEmit == "0")
                    {
                        sNumEndEmit = "";
                    }
                    //
                    foreach (var item in oIListView)
                    {
                        //
                        sIdeTransportadora = item.SubItems[listViewPedidos.Columns["dados_transportadora"].Index].Text;
                        sIdePedidoTran = Auxiliares.Publicas.objSTR.RetString(sIdeTransportadora, "|", 2);
                        //
                        sIdeTransportadora = Auxiliares.Publicas.objSTR.RetString(sIdeTransportadora, "|", 1).Trim();

                        // Field 1 of the hidden column is matched against CodigoeCommerce, the
                        // same match DesenharTela used, so every listed item finds its config
                        // again.
                        iPos = _lsCorreiosCfg.FindIndex(oCorreios => oCorreios.CodigoeCommerce == sIdeTransportadora);

                        // Items without a tracking code get no label, even when they are checked.
                        if (iPos > -1 && item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text != String.Empty)
                        {
                            oMSG.Display("Preparando Etiqueta para Impressão\n" + item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text);
                            //
                            clngIdePedidoTran = 0;
                            Int64.TryParse(sIdePedidoTran, out clngIdePedidoTran);
                            //
                            sIdePedido = item.SubItems[listViewPedidos.Columns["ide_pedido"].Index].Text;
                            //
                            rowsSel = _dtDados.Select("ide_pedido = " + Auxiliares.Publicas.objSTR.QuotedStr(sIdePedido,true));
                            //
                            if (rowsSel != null && rowsSel.Count() > 0)
                            {
                                //
                                sCompl = rowsSel[0]["complemento"].ToString();
                                //
                                sNumEndereco = rowsSel[0]["nro_imovel"].ToString();
                                //
                                sNroCompra = rowsSel[0]["nro_ecommerce"].ToString().Replace("-", "");
                                //
                                sTelefone = rowsSel[0]["nro_fone"].ToString();
                                //
                                if (sTelefone == "")
                                {
                                    // With no landline, the mobile is used. It gets the raw
                                    // nro_ddd in front only when it is shorter than 10 characters;
                                    // a landline always gets it.
                                    sTelefone = rowsSel[0]["nro_celular"].ToString().Trim();
                                    if (sTelefone != string.Empty && sTelefone.Length < 10)
                                        sTelefone = rowsSel[0]["nro_ddd"].ToString().Trim() + sTelefone;
                                }
                                else
                                    sTelefone = rowsSel[0]["nro_ddd"].ToString().Trim() + sTelefone.Trim();
                                //
                                if (sNroCompra == String.Empty)
                                {
                                    // The purchase number falls back from nro_ecommerce, dashes
                                    // removed, to nro_controle to coo.
                                    sNroCompra = rowsSel[0]["nro_controle"].ToString();
                                }
                                if (sNroCompra == String.Empty)
                                {
                                    sNroCompra = rowsSel[0]["coo"].ToString();
                                }
                                //
                                if (sNumEndEmit.Replace("/", "") == "SN" || sNumEndEmit == "0")
                                {
                                    sNumEndEmit = "";
                                }
                                //
                                if (sNumEndereco.Replace("/", "") == "SN" || sNumEndereco == "0")
                                {
                                    sNumEndereco = "";
                                }
                                //
                                dPeso = (decimal)rowsSel[0]["qtd_peso"];
                                //
                                if (dPeso < 99)
                                {
                                    // The weight is scaled like in FecharPLP but not rounded up.
                                    // The int cast truncates, so 0.3505 prints as 350 here while
                                    // the posting document sends 351.
                                    dPeso = dPeso * 1000;
                                }
                                //
                                if (oFormRel == null)
                                {
                                    // Created on the first printable item. If none qualifies it
                                    // stays null and no dialog opens.
                                    oFormRel = new FormRelatorios();
                                    oFormRel.Text = "Etiqueta - Postagem";
                                    oFormRel._oDadosEtiqueta = new List<Report.clsDadosEtiqueta>();
                                    oFormRel._enumRelatorio = FormRelatorios.Relatorios.Etiqueta_A4P_002x004;
                                }
                                //
                                oFormRel._oDadosEtiqueta.Add(new Report.clsDadosEtiqueta());
                                // The index of the entry just added. The lines below fill that
                                // entry.
                                iPosEtiqueta = oFormRel._oDadosEtiqueta.Count() - 1;
                                //
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].Contrato = _oAtivo.oDadosCorreio.IdContrato;
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DscServicoCorreios = _lsCorreiosCfg[iPos].NomeCorreios;
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].NF = sNroCompra;
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].Pedido = item.SubItems[listViewPedidos.Columns["ide_pedido"].Index].Text;
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio = item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text;
                                // Groups the code as 2-3-3-3-2 characters, so "AB123456789CD"
                                // becomes "AB 123 456 789 CD". Codes shorter than 13 characters
                                // make Substring throw, and the catch below shows the error.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio = oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio.Substring(0, 2)
                                    + " " + oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio.Substring(2, 3)
                                    + " " + oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio.Substring(5, 3)
                                    + " " + oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio.Substring(8, 3)
                                    + " " + oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio.Substring(11, 2);
                                // Each order is printed as a single volume.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].Volume = "1/1";
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].Peso = ((int)dPeso).ToString();
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP = rowsSel[0]["nro_cep"].ToString();
                                // Puts a dash after five digits, so "12345678" becomes
                                // "12345-678". A CEP shorter than five characters throws.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP = oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP.Insert(5, "-");
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCidade = rowsSel[0]["municipio"].ToString() + "/" + rowsSel[0]["uf"].ToString();
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DestNome = rowsSel[0]["razao_social"].ToString();

                                // Street and number, then the complement line only when there is
                                // one, then the district. For example: "Rua X, SN\nBairro" when
                                // there is no complement.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].DestEndereco = rowsSel[0]["nome_logradouro"].ToString()
                                    + ", " + (sNumEndereco == "" ? "SN" : sNumEndereco)
                                    + "\n" + (sCompl == string.Empty ? "" : (sCompl + "\n"))
                                    + rowsSel[0]["bairro"].ToString();
                                //
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitCEP = Auxiliares.Publicas.drEmpresa["nro_cep"].ToString();
                                // The sender's CEP gets the same dash rule, and the same
                                // five-character minimum.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitCEP = oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitCEP.Insert(5, "-");
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitCidade = Auxiliares.Publicas.drEmpresa["dsc_municipio"].ToString() + "-" + Auxiliares.Publicas.drEmpresa["uf"].ToString();
                                //
                                sEnderecoEmit = Auxiliares.Publicas.drEmpresa["dsc_endereco"].ToString();
                                //
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitEndereco = sEnderecoEmit + ", " + (sNumEndEmit == "" ? "SN" : sNumEndEmit) +
                                                                                "\n" + (sComplEmit == string.Empty ? "" : (sComplEmit + "\n")) + Auxiliares.Publicas.drEmpresa["dsc_bairro"].ToString();
                                //
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitNome = Auxiliares.Publicas.drEmpresa["dsc_razao_social"].ToString();
                                //
                                string strX = oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP.Replace("-", "").Replace(".", "").Replace(" ", "")
                                    + "00000"
                                    + oFormRel._oDadosEtiqueta[iPosEtiqueta].EmitCEP.Replace("-", "").Replace(".", "").Replace(" ", "")
                                    + "00000"
                                    + DigitoValidadosCEP(oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP).ToString()
                                    + "51"
                                    + item.SubItems[listViewPedidos.Columns["nro_track"].Index].Text
                                    + "00000000"
                                    + _oAtivo.oDadosCorreio.CartaoPostagem.PadLeft(10, '0')
                                    + _lsCorreiosCfg[iPos].CodigoCorreios.ToString().PadLeft(5, '0')
                                    + "00"
                                    + sNumEndereco.PadLeft(5, '0')
                                    + sCompl.PadRight(20).Substring(0, 20)
                                    + "00000"
                                    + sTelefone.PadLeft(12, '0')
                                    + "00000000000000000000|"
                                    + (rowsSel[0]["razao_social"].ToString().PadRight(200)).Substring(0, 30);
                                //
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].qrCodeRotulo = ImageToByteArray(oQrCode.QrCodeDataMatrix(strX));
                                // strX, built above and drawn as the data-matrix code, joins
                                // fixed-width fields. The complement is cut or padded to exactly
                                // 20 characters and the name to exactly 30. PadLeft never
                                // shortens, so a phone longer than 12 digits makes the text
                                // longer. The CEP barcode encodes only the digits.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].imgDestCEP = ImageToByteArray(oQrCode.Barras128(oFormRel._oDadosEtiqueta[iPosEtiqueta].DestCEP.Replace("-", "").Replace(".", ""), 50));
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].imgIconeCorreios = ImageToByteArray(clseCommerce.Properties.Resources.logo_correios_1);
                                // The shop logo is read from the working directory. It is null
                                // when the file is missing.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].imgLogoLoja = FileImageToByteArray("logo_loja.png");
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].imgSimboloCorreios = ImageToByteArray(clseCommerce.Properties.Resources.correios_simbolos_sedex);
                                // The tracking barcode encodes the spaced form built above, such
                                // as "AB 123 456 789 CD", not the raw code.
                                oFormRel._oDadosEtiqueta[iPosEtiqueta].BarrasRastreio = ImageToByteArray(oQrCode.Barras128(oFormRel._oDadosEtiqueta[iPosEtiqueta].CodigoRastreio, 50));
                            }

                        }
                    }
                    //
                    if (oFormRel != null)
                    {
                        // One modal dialog shows every label built in this run.
                        oFormRel.ShowDialog();
                    }
                }
                else
                {
                    MessageBox.Show("Selecione o Pedido !");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "ButtonImprimir_Click: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The report form is disposed even when building a label throws.
                if (oFormRel != null)
                {
                    oFormRel.Dispose();
                    oFormRel = null;
                }
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

        }
        #endregion
        #region buttonImprimirPLP_Click
        /// <summary>
        /// Reads the pickers and check boxes again first, so the PLP form gets the current filter
        /// even if Filtrar was not clicked. The same filter instance is shared with that form.
        /// </summary>
        private void buttonImprimirPLP_Click(object sender, EventArgs e)
        {
            FormImprimirPLPs oFormImprimirPLP = null;

            try
            {
                PutServicosFiltro(ref oServicosFiltro);
                //
                oFormImprimirPLP = new FormImprimirPLPs();
                //
                oFormImprimirPLP._lsCorreiosCfg = _lsCorreiosCfg;
                oFormImprimirPLP._oAtivo = _oAtivo;
                oFormImprimirPLP._oEcommerce = _oEcommerce;
                oFormImprimirPLP._oServicosFiltro = oServicosFiltro;
                //
                oFormImprimirPLP.ShowDialog(this);
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "buttonImprimirPLP_Click: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                if (oFormImprimirPLP != null)
                {
                    oFormImprimirPLP.Dispose();
                    oFormImprimirPLP = null;
                }
            }
        }
        #endregion
        #region dateTimePickerDe_ValueChanged
        /// <summary>
        /// Both pickers are wired to this handler. Each value change sends a "." keystroke to the
        /// focused control.
        /// </summary>
        private void dateTimePickerDe_ValueChanged(object sender, EventArgs e)
        {
            SendKeys.Send(".");
        }
        #endregion
        #region F9Button_Click 
        /// <summary>
        /// Trata clique do usuario no botao F9.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            //
            try
            {
                //
                if (F9Button.Enabled)
                {
                    // The button is disabled before closing, so a second click or F9 while closing
                    // does nothing. If Close throws, the catch enables it again.
                    F9Button.Enabled = false;
                    _bClose = true;
                    Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
                //
                F9Button.Enabled = true;
            }
        }
        #endregion
        #region FormGerarEtiquetas_FormClosing
        /// <summary>
        /// Verifica a intencao do usuario.
        /// </summary>
        private void FormGerarEtiquetas_FormClosing(object sender, FormClosingEventArgs e)
        {
            //
            if (!_bClose)
            {
                // A close from the close box comes here first. The close goes ahead only when
                // F9Button_Click set _bClose.
                F9Button_Click(null, new EventArgs());
                // Cancel is set from _bClose as it stands after the call, so the close is
                // cancelled only when F9Button_Click did not set it.
                e.Cancel = !_bClose;
            }
        }
        #endregion
        #region FormGerarEtiquetas_KeyDown
        /// <summary>
        /// Rotina executada quando o usuario aciona qualquer tecla do teclado.
        /// </summary>
        private void FormGerarEtiquetas_KeyDown(object sender, KeyEventArgs e)
        {
            int iContinua = 0;
            Control oControl;
            //
            if (e.Modifiers == Keys.None)
            {
                // Only keys pressed with no modifier are handled. For example, Shift+Enter and
                // Ctrl+F9 pass through untouched.
                switch (e.KeyCode)
                {
                    case Keys.Return:
                        //
                        iContinua = 1;
                        // The key press is suppressed so the focused control never gets Enter.
                        // Focus then moves to the next tab stop, going forward and wrapping
                        // around.
                        oControl = this.ActiveControl;
                        //
                        e.SuppressKeyPress = true;
                        e.Handled = true;
                        //
                        if (iContinua == 0)
                            return;
                        //
                        SelectNextControl(this.ActiveControl, true, true, true, true);
                        break;
                    // F9 follows the same path as clicking the button, including the guard on the
                    // disabled state.
                    case Keys.F9:
                        F9Button_Click(sender, e);
                        break;
                }
            }
        }
        #endregion
        #region FormGerarEtiquetas_Load 
        /// <summary>
        /// Rotina executada no primeiro LOAD da tela.
        /// </summary>
        private async void FormGerarEtiquetas_Load(object sender, EventArgs e)
        {
            //
            _bClose = false;
            //
            try
            {
                // The XML helper is created before anything else, so FecharPLP can use it later.
                // The default filter covers the last seven days to today, with both boxes clear.
                oXMLClass = new Auxiliares.clsXMLJSonClass();
                //
                dateTimePickerDe.Value = DateTime.Now.AddDays(-7);
                dateTimePickerAte.Value = DateTime.Now;
                checkBoxEtiquetas.Checked = false;
                checkBoxPLPs.Checked = false;

                // Builds the filter from the defaults just set, then runs the same load-and-draw
                // sequence as Filtrar.
                PutServicosFiltro(ref oServicosFiltro);
                //
                await CarregarDadosAsync(oServicosFiltro);
                
                //
                await DesenharTela();
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, "FormGerarEtiquetas_Load: \n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
                // _bClose is set before Close, so FormClosing lets the form close without going
                // through F9Button_Click.
                _bClose = true;
                Close();
            }
        }
        #endregion
        #endregion

        #region WndProc
        /// <summary>
        /// For message 0x0112 with WParam 61472, the form calls MostrarDesktop and returns without
        /// passing the message to base, so the default handling of that command never runs. Every
        /// other message goes to base.WndProc.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 0x0112:
                    switch (m.WParam.ToInt32())
                    {
                        case 61472:
                            Auxiliares.Publicas.objAUX.MostrarDesktop();
                            return;
                    }
                    break;
            }
            base.WndProc(ref m);
        }
        #endregion

        #region CreateParams
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // Adds the bit 0x200 to the window class style on top of whatever
                // base.CreateParams already sets.
                cp.ClassStyle |= 0x200;
                return cp;
            }
        }
        #endregion

        #endregion
    }
}
