/*
 * Collects an amount, a surcharge percentage and a discount percentage, computes the total, and
 * splits it into one or more instalment titles with numbered slips and due dates shown in a grid.
 * The caller fills the public fields before showing the form: the amount, the client row and a
 * grid of existing titles with a selection column. Pressing Enter in the period box builds the
 * grid; F12 then runs one SQL batch that updates the selected existing titles and inserts the new
 * ones, logs the result and closes; F9 closes without writing. After the form closes, the caller
 * reads _bF9 and _sDtVenc.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Conexao;
using static Conexao.ADOSeven;
using Auxiliares;
using Almevik;
using System.Collections.Generic;
using TorneRia;

namespace Clientes_Cobranca
{
    /// <summary>
    /// Dialog that the caller sets up through its public fields and reads back after it closes.
    /// </summary>
    public class FormBoleto : System.Windows.Forms.Form
    {
        #region Variaveis
        /// <summary>
        /// Starting amount from the caller; when it is above zero, Load formats it into the value
        /// box and computes the total from it.
        /// </summary>
        public decimal _dValor;
        /// <summary>
        /// Client row whose COD_CLIENTE column is used in the UPDATE filter, in every inserted
        /// title and in the log entry.
        /// </summary>
        public DataRow _drCliente;
        /// <summary>
        /// Set by Sair: true when the form closed through F9, false after the F12 path.
        /// </summary>
        public bool _bF9;
        /// <summary>
        /// Caller-supplied grid of existing titles; F12 reads rows whose SELECIONA cell parses as
        /// true and needs the LOJA, VENCIMENTO, NRO_PARATU, TITULO and EMISSAO columns, with
        /// EMISSAO holding a DateTime. The default instance is an empty grid, so nothing is updated
        /// unless the caller replaces it.
        /// </summary>
        public DataGridView _dgAux = new DataGridView();
        /// <summary>
        /// After F12, holds the latest due date among the generated rows, as grid text; it starts
        /// empty, is never reset, and is only replaced by a later date.
        /// </summary>
        public string _sDtVenc = "";
        private GenericSql _oAdo = new GenericSql();
        private GenericCommand _oComando = new GenericCommand();
        private Auxiliar _objAux = new Auxiliar();
        private SStrings _objStr = new SStrings();
        private Data _oData = new Data();
        /// <summary>
        /// When true, the next key typed in a due-date cell replaces the cell text instead of
        /// appending to it; Load and CellValidating set it, and the first such key clears it.
        /// </summary>
        public bool _bSel;
        /// <summary>
        /// Rebuilt for each grid row in F12 and handed to ComandoTxt.Inserir_Titulo to produce that
        /// row's insert text.
        /// </summary>
        private TorneRia.Publicas.Titulo _oTitulo;
       
        #endregion
        #region Enums
        /// <summary>
        /// Indexes match the order in which Desenhar adds columns; only Vencimento is compared, to
        /// limit key editing and validation to the due-date column.
        /// </summary>
        private enum Colunas
        {
            Titulo = 0,
            Vencimento = 1,
            Valor = 2
        }
        #endregion
        #region Delegates
        #endregion
        #region Structs
        /// <summary>
        /// Identifying fields of one selected existing title; as a struct it is copied when added
        /// to the list, so F12 can refill the same local for every row.
        /// </summary>
        struct Titulo
        {
            public string sNRO_TITULO_FINANCEIRO;
            public string sDTA_TITULO_FINANCEIRO;
                       

            public string sCOD_RELACIONADO;
            public string sCOD_LOJA;
            public string sDTA_VENCIMENTO;
            public string sNRO_PARCELA_ATUAL;
        }
        #endregion
        #region Metodos
        public FormBoleto()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
        }
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal; null is
        /// returned unchanged.
        /// </summary>
        private static string TextoSql(string sValor)
        {
            return sValor == null ? null : sValor.Replace("'", "''");
        }
        #region Cálculos
        /// <summary>
        /// Surcharge and discount are percentages of the value box, not of each other: value 200,
        /// surcharge 10 and discount 5 give 20 and 10, so the total is 210. A zero entry stays
        /// zero. Text that does not parse, such as an empty box, surfaces as a wrapped exception.
        /// </summary>
        private void CalculaValor()
        {
            try
            {
                decimal dValor;
                decimal dAcrescimo;
                decimal dJuros;
                KeyPressEventArgs oEvent = null;
                dValor = Convert.ToDecimal(ValortextBox.Text);

                dAcrescimo = Convert.ToDecimal(AcrescimotextBox.Text);
                dJuros = Convert.ToDecimal(JurostextBox.Text);

                if (dAcrescimo > 0)
                {
                    dAcrescimo = ((dAcrescimo/100) * dValor);
                }

                if (dJuros > 0)
                {
                    dJuros = ((dJuros/100) * dValor);
                }

                dValor = dValor + dAcrescimo - dJuros;
                TotaltextBox.Text = dValor.ToString();

                // A null event and true make FormatVal rewrite the whole total box using the
                // configured number of decimal places, the same call used by the Validated
                // handler.
                FormatVal.Valor(ref oEvent, ref TotaltextBox, true, Almevik.ProPublicas.iCasasVlr);

            }
            catch (Exception ex)
            {
                throw (new Exception("Erro CalculaValor \n" + ex.Message));
            }
        }
        #endregion
        #region Desenvolvimentos
        /// <summary>
        /// The first call creates the three columns whose names F12 reads back; every later call
        /// only clears the rows, so each ValidaTitulo run rebuilds the list from scratch.
        /// </summary>
        private void Desenhar()
        {
            try
            {

                if (this.TitulosdataGridView.ColumnCount > 0)
                {
                    this.TitulosdataGridView.Rows.Clear();
                }
                else
                {
                    this.TitulosdataGridView.Columns.Add("NRO_TITULO_FINANCEIRO", "Título");
                    this.TitulosdataGridView.Columns["NRO_TITULO_FINANCEIRO"].Width = 150;
                    this.TitulosdataGridView.Columns["NRO_TITULO_FINANCEIRO"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                    this.TitulosdataGridView.Columns.Add("DTA_VENCIMENTO", "VENCIMENTO");
                    this.TitulosdataGridView.Columns["DTA_VENCIMENTO"].Width = 150;
                    this.TitulosdataGridView.Columns["DTA_VENCIMENTO"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;

                    this.TitulosdataGridView.Columns.Add("VLR_TITULO", "VALOR");
                    this.TitulosdataGridView.Columns["VLR_TITULO"].Width = 150;
                    this.TitulosdataGridView.Columns["VLR_TITULO"].DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight;

                }
                
            }
            catch (Exception ex)
            {
                throw (new Exception("Erro Desenhar \n" + ex.Message));
            }
        }
        #endregion
        #region Eventos
        /// <summary>
        /// The command is bound to the shared connection here, before F12 can execute it. A preset
        /// amount is formatted, the total is computed, and the value text is selected so typing
        /// overwrites it.
        /// </summary>
        private void FormBoleto_Load(object sender, EventArgs e)
        {
            try
            {
                _oComando.Connection = GenericCommand.GenericConnection;                
                
                if (this._dValor > 0)
                {
                    ValortextBox.Text = this._objAux.FormatDec(this._dValor.ToString(), Almevik.ProPublicas.iCasasVlr, true);
                    CalculaValor();
                    ValortextBox.Select();
                    ValortextBox.SelectAll();
                    _bSel = true;
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Records which path closed the form before closing, so the caller can read _bF9
        /// afterwards.
        /// </summary>
        private void Sair(bool bF9)
        {
            try
            {
                this._bF9 = bF9;
                this.Close();
            }
            catch (Exception ex)
            {
                throw (new Exception("Erro Sair \n" + ex.Message));
            }
        }
        /// <summary>
        /// Rebuilds the instalment grid from the total, the instalment count and the period in
        /// days, and reserves slip numbers from the store's BOLETO / ESCRITORIO SEQUENCIA setting,
        /// read with "R" and written with "W".
        /// </summary>
        private void ValidaTitulo()
        {
            try
            {
                decimal dTotal;
                decimal dAux;
                int iPar;
                int iPeriodo;
                DateTime dtVencimento;
                dtVencimento = new DateTime();
                string sContador = string.Empty;
                string sContAdd = string.Empty;

                Desenhar();

                // The start date is the current date; only the single-instalment branch and the
                // later instalments add the period to it.
                dtVencimento = System.DateTime.Now;

                dTotal = Convert.ToDecimal(TotaltextBox.Text);
                // An empty instalment box becomes 1, and the value is written back so the screen
                // shows what was used; the period box is handled the same way. A typed 0
                // instalments is below 2, so it takes the single-row branch.
                if (this.ParcelatextBox.Text == "")
                {
                    this.ParcelatextBox.Text = "1";
                }

                iPar = Convert.ToInt32(this.ParcelatextBox.Text);
                if (this.PeriodotextBox.Text == "")
                {
                    this.PeriodotextBox.Text = "1";
                }
                
                iPeriodo = Convert.ToInt32(this.PeriodotextBox.Text);




                Almevik.ProPublicas.Configuracao(this, "BOLETO", "ESCRITORIO SEQUENCIA", ref sContador, Almevik.ProPublicas.ConfiguracaoEnum.TabelaLoja,
                    string.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Empresa, "R");
                // A missing counter, or one that is not a valid Int64, restarts the sequence at 1.
                if (sContador == string.Empty)
                    sContador = "1";
                if (!this._objAux.TestNumeroInt64(sContador))
                {
                    sContador = "1";
                }
                // The incremented counter is saved before any row is built. The value is consumed
                // even if the slips are never confirmed, and it advances by the number of
                // instalments that follow.
                sContAdd = (Convert.ToInt64(sContador) + iPar).ToString();
                Almevik.ProPublicas.Configuracao(this, "BOLETO", "ESCRITORIO SEQUENCIA", ref sContAdd, 
                                                    Almevik.ProPublicas.ConfiguracaoEnum.TabelaLoja, string.Empty, 
                                                    Almevik.ProPublicas.sCodLoja, 
                                                    Auxiliares.Auxiliar.TipoConexao.Empresa, 
                                                    "W");
                // The slip number is the stored counter value with a leading "2". For example, a
                // stored 7 becomes "27" here before padding, and 7 plus the instalment count has
                // already been written back for the next run.
                sContador = "2" + sContador;
                // PadL brings the prefixed number to a width of 6 with '0' as the fill character.
                sContador = _objStr.PadL(sContador, 6, '0');

                // Each instalment is the total divided by the count and formatted to the
                // configured decimals; the remainder left by that rounding goes into the first
                // row. For example, 100 over 3 rows at two decimals gives 33.33 each, the sum is
                // 99.99, dAux is 0.01, and the first row shows 33.34.
                if (iPar > 1)
                {
                    dTotal = Convert.ToDecimal(this._objAux.FormatDec((dTotal / iPar).ToString(), Almevik.ProPublicas.iCasasVlr, true));
                    dAux = 0;
                    for (int i = 0; i < iPar; i++)
                    {
                        dAux = dAux + dTotal;
                    }

                    // dAux is reused here: it held the sum of the rounded instalments and now
                    // holds the difference from the displayed total.
                    dAux = Convert.ToDecimal(TotaltextBox.Text) - dAux;

                    for (int i = 0; i < iPar; i++)
                    {
                        // The first row is due on the start date. Each later row adds the period
                        // again and increments the number. Because the number goes through
                        // Convert.ToInt64, leading zeros are dropped from the second row onward,
                        // so "000027" plus one becomes "28".
                        if (i == 0)
                        {
                            this.TitulosdataGridView.Rows.Add(new object[] { sContador, _oData.DToC(dtVencimento), _objAux.FormatDec((dTotal + dAux).ToString(), Almevik.ProPublicas.iCasasVlr, true) });

                        }
                        else
                        {
                            sContador = (Convert.ToInt64(sContador) + 1).ToString();
                            dtVencimento = dtVencimento.AddDays(iPeriodo);
                            this.TitulosdataGridView.Rows.Add(new object[] { sContador, _oData.DToC(dtVencimento), _objAux.FormatDec(dTotal.ToString(), Almevik.ProPublicas.iCasasVlr, true) });
                        }
                    }
                }
                else
                {
                    // A single instalment is due one period after today, and its number is the
                    // padded counter with "01" appended.
                    dtVencimento = dtVencimento.AddDays(iPeriodo);
                    sContador = sContador + "01";
                    this.TitulosdataGridView.Rows.Add(new object[] { sContador, _oData.DToC(dtVencimento), _objAux.FormatDec(dTotal.ToString(), Almevik.ProPublicas.iCasasVlr, true) });
                }

            }
            catch (Exception ex)
            {
                throw (new Exception("Erro ValidaTitulo \n" + ex.Message));
            }

        }

        #endregion
        #endregion


        /// <summary>
        /// Enter moves focus through value, surcharge, discount, instalments and period; the total
        /// box also jumps to instalments. Enter in the period box builds the grid and focuses it if
        /// rows were added, and any error from that build is shown in a message box.
        /// </summary>
        private void EntertextBox_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyCode == Keys.Enter)
                {
                    switch (((TextBox)sender).Name)
                    {
                        case "ValortextBox":
                            this.AcrescimotextBox.Select();
                            this.AcrescimotextBox.SelectAll();
                            break;
                        case "AcrescimotextBox":
                            this.JurostextBox.Select();
                            this.JurostextBox.SelectAll();
                            break;
                        case "JurostextBox":
                            this.ParcelatextBox.Select();
                            this.ParcelatextBox.SelectAll();
                            break;
                        case "TotaltextBox":
                            ParcelatextBox.Select();
                            ParcelatextBox.SelectAll();
                            break;
                        case "ParcelatextBox":
                            this.PeriodotextBox.Select();
                            this.PeriodotextBox.SelectAll();
                            break;
                        case "PeriodotextBox":
                            ValidaTitulo();
                            if (TitulosdataGridView.RowCount > 0)
                            {
                                this.TitulosdataGridView.Select();
                            }
                            break;
                           
                    }


                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro EntertextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// KeyPreview is on, so the form sees F9 and F12 before the focused control does; both are
        /// routed to the button handlers, which check Enabled themselves.
        /// </summary>
        private void FormBoleto_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                switch (e.KeyCode)
                {
                    case Keys.F9:
                        F9Button_Click(this.F9Button, new EventArgs());
                        break;
                    case Keys.F12:
                        F12Button_Click(this.F12Button, new EventArgs());
                        break;
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro FormBoleto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Rejects every character that is not a digit or a control key, so separators and signs
        /// can't be typed. Boxes other than instalments and period pass the key to FormatVal, with
        /// false, to shape the amount as it is typed; those two boxes keep plain digits.
        /// </summary>
        private void textBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            try
            {
                TextBox oText = new TextBox();

                if (!char.IsDigit(e.KeyChar) && !char.IsControl(e.KeyChar))
                {
                    e.Handled = true;
                    return;
                }

                oText = (TextBox)sender;
                if (oText.Name != "ParcelatextBox" && oText.Name != "PeriodotextBox") 
                {
                    FormatVal.Valor(ref e, ref oText, false, Almevik.ProPublicas.iCasasVlr);
                    sender = oText;
                }
                             
               
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro textBox_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// The button is disabled while Sair runs so a repeated press or F9 key is ignored; it is
        /// re-enabled afterwards and also on error.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.F9Button.Enabled)
                {
                    this.F9Button.Enabled = false;
                    this.Sair(true);
                    this.F9Button.Enabled = true;
                }
            }
            catch (Exception ex)
            {
                this.F9Button.Enabled = true;
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
                
            }
        }

        /// <summary>
        /// Runs only when the button is enabled and the grid has rows; with an empty grid it shows
        /// a prompt instead. Boleto and Titulos collect readable descriptions of the old and new
        /// titles for the log entry.
        /// </summary>
        private void F12Button_Click(object sender, EventArgs e)
        {

            Titulo oTitulo = new Titulo();
            List<Titulo> TitulosExcluir = new List<Titulo>();
            string Boleto = "";
            string Titulos = "";

            try
            {
                if (this.F12Button.Enabled && this.TitulosdataGridView.RowCount > 0)
                {
                    this.F12Button.Enabled = false;

                    decimal dPrincipal;
                    decimal dAcrescimo;
                    decimal dJuros;

                    // Each selected caller row becomes a Titulo; its emission date is converted
                    // with DToST so it can be compared in the UPDATE text, which needs a DateTime
                    // in the EMISSAO cell.
                    for (int i = 0; i < this._dgAux.RowCount; i++)
                    {
                        if (Boolean.Parse(this._dgAux.Rows[i].Cells["SELECIONA"].Value.ToString()))
                        {
                            oTitulo.sCOD_LOJA = this._dgAux.Rows[i].Cells["LOJA"].Value.ToString();
                            oTitulo.sCOD_RELACIONADO = this._drCliente["COD_CLIENTE"].ToString();
                            oTitulo.sDTA_VENCIMENTO = this._dgAux.Rows[i].Cells["VENCIMENTO"].Value.ToString();
                            oTitulo.sNRO_PARCELA_ATUAL = this._dgAux.Rows[i].Cells["NRO_PARATU"].Value.ToString();
                            oTitulo.sNRO_TITULO_FINANCEIRO = this._dgAux.Rows[i].Cells["TITULO"].Value.ToString();
                            oTitulo.sDTA_TITULO_FINANCEIRO = this._oData.DToST((DateTime)this._dgAux.Rows[i].Cells["EMISSAO"].Value, false);


                            if (Boleto != "")
                            {
                                Boleto = Boleto + " , ";
                            }
                            Boleto = Boleto + "NRO_TITULO = " + oTitulo.sNRO_TITULO_FINANCEIRO.ToString() + 
                                    " DTA_TITULO = " + oTitulo.sDTA_TITULO_FINANCEIRO;

                            TitulosExcluir.Add(oTitulo);
                        }
                    }

                    // Describes every generated row by number and due date for the log entry only;
                    // nothing here reaches the SQL.
                    for (int i = 0; i < this.TitulosdataGridView.RowCount; i++)
                    {
                        if (Titulos != "")
                        {
                            Titulos = Titulos + " , ";
                        }
                        Titulos = Titulos + "NRO_TITULO = " + this.TitulosdataGridView.Rows[i].Cells["NRO_TITULO_FINANCEIRO"].Value
                            + " VENCIMENTO = " + this.TitulosdataGridView.Rows[i].Cells["DTA_VENCIMENTO"].Value;
                    }

                    // All statements go into one command text: first one UPDATE per selected
                    // title, matched on number, emission date and client, setting status Q,
                    // appending the user note and stamping the server's GETDATE(); then the
                    // inserts are appended after them.
                    this._oComando.CommandText = "";
                    for (int i = 0; i < TitulosExcluir.Count; i++)
                    {
                        this._oComando.CommandText = this._oComando.CommandText + " UPDATE TB_TITULO_FINANCEIRO SET \n  STS_TITULO_FINANCEIRO = 'Q', \n  DSC_OBSERVACAO = ISNULL(DSC_OBSERVACAO,'') + ' CLIENTE COBRANCA USUÁRIO " + TextoSql(ProPublicas.sUser) + " !', \n DTA_PAGAMENTO = GETDATE() \n" +
                        " WHERE \n NRO_TITULO_FINANCEIRO = '" + TextoSql(TitulosExcluir[i].sNRO_TITULO_FINANCEIRO) +
                        "' AND \n DTA_TITULO_FINANCEIRO = '" + TextoSql(TitulosExcluir[i].sDTA_TITULO_FINANCEIRO) +
                        "' AND \n COD_RELACIONADO = '" + TextoSql(TitulosExcluir[i].sCOD_RELACIONADO) + "' \n";
                    }



                    // The surcharge and discount amounts are computed from the value box and split
                    // evenly across rows without rounding; for example, value 200 with surcharge
                    // 10 gives 20, or 10 per row over 2 rows. valorTotal is the row's grid amount,
                    // which already includes them.
                    for (int i = 0; i < this.TitulosdataGridView.RowCount; i++)
                    {
                        this._oTitulo = new TorneRia.Publicas.Titulo();
                        dPrincipal = Convert.ToDecimal(this.TitulosdataGridView.Rows[i].Cells["VLR_TITULO"].Value.ToString());
                        dAcrescimo = Convert.ToDecimal(this.AcrescimotextBox.Text);
                        dAcrescimo = (dAcrescimo / 100) * Convert.ToDecimal(this.ValortextBox.Text);
                        dAcrescimo = dAcrescimo / this.TitulosdataGridView.RowCount;

                        dJuros = Convert.ToDecimal(this.JurostextBox.Text);
                        dJuros = (dJuros / 100) * Convert.ToDecimal(this.ValortextBox.Text);
                        dJuros = dJuros / this.TitulosdataGridView.RowCount;

                        this._oTitulo.codCliente = this._drCliente["COD_CLIENTE"].ToString();
                        this._oTitulo.codEstTit = "T";
                        this._oTitulo.codLojaGeracao = ProPublicas.sCodLoja;
                        // The generation stamp combines the company's billing date from drEmpresa
                        // with the current time of day.
                        this._oTitulo.dtaGeracao = this._oData.DToS(DateTime.Parse(Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"].ToString())) + " " + this._oData.DToHS(DateTime.Now);
                        // Due dates come from the grid text, which the user may have retyped
                        // through the grid key handler, and are converted here with CToS.
                        this._oTitulo.dtaVenc = this._oData.CToS(this.TitulosdataGridView.Rows[i].Cells["DTA_VENCIMENTO"].Value.ToString());
                        this._oTitulo.flagCta = "R";
                        this._oTitulo.nroParcAtu = "1";
                        this._oTitulo.nroTitulo = this.TitulosdataGridView.Rows[i].Cells["NRO_TITULO_FINANCEIRO"].Value.ToString();
                        this._oTitulo.observacao = "CLIENTE COBRANCA USUÁRIO " + ProPublicas.sUser + " !";
                        this._oTitulo.Statustitulo = "A";
                        this._oTitulo.ValorAcrescimo = dAcrescimo;
                        this._oTitulo.ValorJuros = dJuros;
                        this._oTitulo.valorTotal = dPrincipal;

                        // Keeps the latest due date seen; the first row seeds the field only while
                        // it is still empty.
                        if (this._sDtVenc == string.Empty)
                        {
                            this._sDtVenc = this.TitulosdataGridView.Rows[i].Cells["DTA_VENCIMENTO"].Value.ToString();
                        }
                        else
                        {
                            if (this._oData.CToD(this._sDtVenc) < this._oData.CToD(this.TitulosdataGridView.Rows[i].Cells["DTA_VENCIMENTO"].Value.ToString()))
                            {
                                this._sDtVenc = this.TitulosdataGridView.Rows[i].Cells["DTA_VENCIMENTO"].Value.ToString();
                            }
                        }

                        this._oComando.CommandText = this._oComando.CommandText + ComandoTxt.Inserir_Titulo(this._oTitulo);

                    }

                    // The UPDATEs and inserts run as one execution; a log entry is recorded only
                    // when it returns true, and the form closes through Sair(false) either way.
                    if (this._oAdo.GenericExecSqlNonQuery(this._oComando, true, false, true, true))
                    {
                        Conexao.Util.Registra_Ocor("Titulos Gerados em Cliente Cobrancas Titulos Anteriores " + Boleto + " Para Titulos " + Titulos, this._oData.DToS(DateTime.Parse(Auxiliares.Publicas.drEmpresa["DTA_FATURAMENTO"].ToString())), ProPublicas.sCodLoja, "A", this._drCliente["COD_CLIENTE"].ToString(), ProPublicas.sUser, null);
                    }


                    Sair(false);

                    this.F12Button.Enabled = true;

                }
                else
                {
                    if (this.F12Button.Enabled && this.TitulosdataGridView.RowCount == 0)
                    {
                        MessageBox.Show(this, "Adicione Um Titulo!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                this.F12Button.Enabled = true;
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

       
        /// <summary>
        /// The grid edit mode is programmatic, so due-date cells are edited by hand here. Digits
        /// and '/' are appended, backspace (8) removes the last character, and other keys leave the
        /// text as it was. With _bSel set, typing 1 into a filled cell leaves just "1". Keys in
        /// other columns change nothing.
        /// </summary>
        private void TitulosdataGridView_KeyPress(object sender, KeyPressEventArgs e)
        {
            int iRow = -1;
            int iColum = -1;
            string sTitulo = "";
            try
            {
                iRow = this.TitulosdataGridView.CurrentRow.Index;
                iColum = this.TitulosdataGridView.CurrentCell.ColumnIndex;
                if (iColum == (int)Colunas.Vencimento)
                {
                    sTitulo = this.TitulosdataGridView.Rows[iRow].Cells[iColum].Value.ToString();
                    if (char.IsDigit(e.KeyChar) || char.IsControl(e.KeyChar) || e.KeyChar.ToString() == "/")
                    {
                        if (this._bSel)
                        {
                            sTitulo = string.Empty;
                            this._bSel = false;
                        }

                        if (char.IsDigit(e.KeyChar) || e.KeyChar.ToString() == "/")
                        {
                            sTitulo = sTitulo + e.KeyChar.ToString();
                        }
                        else
                        {
                            if (e.KeyChar == 8)
                            {
                                if (sTitulo.Length >= 1)
                                {
                                    sTitulo = sTitulo.Substring(0, sTitulo.Length - 1);
                                }
                            }
                        }
                    }
                    this.TitulosdataGridView.Rows[iRow].Cells[iColum].Value = sTitulo;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro TitulosdataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Marks every key as handled, so no characters reach the box; the designer wires both
        /// TotaltextBox and ValortextBox to it.
        /// </summary>
        private void TotaltextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// Leaving a due-date cell sets _bSel, so the next edit in that column starts from an empty
        /// cell.
        /// </summary>
        private void TitulosdataGridView_CellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            try
            {
                if (e.ColumnIndex == (int)Colunas.Vencimento)
                {
                    this._bSel = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro TitulosdataGridView_CellValidating", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void ParcelatextBox_TextChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Runs when the value, surcharge, discount or total box loses focus: the box is
        /// reformatted to the configured decimals, then the total is recomputed from all three
        /// inputs.
        /// </summary>
        private void ValidartextBox_Validated(object sender, EventArgs e)
        {
            try
            {
                TextBox oText = new TextBox();
                KeyPressEventArgs oEvent = null;
                oText = (TextBox)sender;
                FormatVal.Valor(ref oEvent, ref oText, true, Almevik.ProPublicas.iCasasVlr);
                sender = oText;
                CalculaValor();                
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro ValidartextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBoleto));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.F9Button = new System.Windows.Forms.Button();
            this.F12Button = new System.Windows.Forms.Button();
            this.label6 = new System.Windows.Forms.Label();
            this.ValortextBox = new System.Windows.Forms.TextBox();
            this.AcrescimotextBox = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.JurostextBox = new System.Windows.Forms.TextBox();
            this.label8 = new System.Windows.Forms.Label();
            this.TotaltextBox = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.PeriodotextBox = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.ParcelatextBox = new System.Windows.Forms.TextBox();
            this.label11 = new System.Windows.Forms.Label();
            this.TitulosdataGridView = new System.Windows.Forms.DataGridView();
            this.label12 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)
              (this.TitulosdataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label1.Location = new System.Drawing.Point(5, 5);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(510, 2);
            this.label1.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label2.Location = new System.Drawing.Point(5, 262);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(510, 2);
            this.label2.TabIndex = 1;
            // 
            // label3
            // 
            this.label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label3.Location = new System.Drawing.Point(5, 222);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(510, 2);
            this.label3.TabIndex = 2;
            // 
            // label4
            // 
            this.label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label4.Location = new System.Drawing.Point(5, 5);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(2, 259);
            this.label4.TabIndex = 3;
            // 
            // label5
            // 
            this.label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.label5.Location = new System.Drawing.Point(513, 5);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(2, 259);
            this.label5.TabIndex = 4;
            // 
            // F9Button
            // 
            this.F9Button.Anchor = (System.Windows.Forms.AnchorStyles.Bottom);
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.Location = new System.Drawing.Point(187, 227);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(71, 28);
            this.F9Button.TabIndex = 7;
            this.F9Button.Text = "F9";
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // F12Button
            // 
            this.F12Button.Anchor = (System.Windows.Forms.AnchorStyles.Bottom);
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.Location = new System.Drawing.Point(264, 227);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(71, 28);
            this.F12Button.TabIndex = 8;
            this.F12Button.Text = "F12";
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.Location = new System.Drawing.Point(36, 11);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(41, 16);
            this.label6.TabIndex = 9;
            this.label6.Text = "Valor";
            // 
            // ValortextBox
            // 
            this.ValortextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ValortextBox.Location = new System.Drawing.Point(16, 30);
            this.ValortextBox.Name = "ValortextBox";
            this.ValortextBox.Size = new System.Drawing.Size(85, 22);
            this.ValortextBox.TabIndex = 10;
            this.ValortextBox.Text = "0,00";
            this.ValortextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ValortextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.ValortextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TotaltextBox_KeyPress);
            this.ValortextBox.Validated += new System.EventHandler(this.ValidartextBox_Validated);
            // 
            // AcrescimotextBox
            // 
            this.AcrescimotextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AcrescimotextBox.Location = new System.Drawing.Point(109, 30);
            this.AcrescimotextBox.Name = "AcrescimotextBox";
            this.AcrescimotextBox.Size = new System.Drawing.Size(53, 22);
            this.AcrescimotextBox.TabIndex = 12;
            this.AcrescimotextBox.Text = "0,00";
            this.AcrescimotextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.AcrescimotextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.AcrescimotextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBox_KeyPress);
            this.AcrescimotextBox.Validated += new System.EventHandler(this.ValidartextBox_Validated);
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label7.Location = new System.Drawing.Point(103, 11);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(74, 16);
            this.label7.TabIndex = 11;
            this.label7.Text = "Acréscimo";
            // 
            // JurostextBox
            // 
            this.JurostextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.JurostextBox.Location = new System.Drawing.Point(194, 30);
            this.JurostextBox.Name = "JurostextBox";
            this.JurostextBox.Size = new System.Drawing.Size(50, 22);
            this.JurostextBox.TabIndex = 14;
            this.JurostextBox.Text = "0,00";
            this.JurostextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.JurostextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.JurostextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBox_KeyPress);
            this.JurostextBox.Validated += new System.EventHandler(this.ValidartextBox_Validated);
            // 
            // label8
            // 
            this.label8.AutoSize = true;
            this.label8.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label8.Location = new System.Drawing.Point(193, 11);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(66, 16);
            this.label8.TabIndex = 13;
            this.label8.Text = "Desconto";
            // 
            // TotaltextBox
            // 
            this.TotaltextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TotaltextBox.Location = new System.Drawing.Point(276, 30);
            this.TotaltextBox.Name = "TotaltextBox";
            this.TotaltextBox.Size = new System.Drawing.Size(85, 22);
            this.TotaltextBox.TabIndex = 16;
            this.TotaltextBox.Text = "0,00";
            this.TotaltextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.TotaltextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.TotaltextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TotaltextBox_KeyPress);
            this.TotaltextBox.Validated += new System.EventHandler(this.ValidartextBox_Validated);
            // 
            // label9
            // 
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label9.Location = new System.Drawing.Point(296, 11);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(39, 16);
            this.label9.TabIndex = 15;
            this.label9.Text = "Total";
            // 
            // PeriodotextBox
            // 
            this.PeriodotextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.PeriodotextBox.Location = new System.Drawing.Point(433, 30);
            this.PeriodotextBox.Name = "PeriodotextBox";
            this.PeriodotextBox.Size = new System.Drawing.Size(64, 22);
            this.PeriodotextBox.TabIndex = 20;
            this.PeriodotextBox.Text = "1";
            this.PeriodotextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.PeriodotextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.PeriodotextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBox_KeyPress);
            // 
            // label10
            // 
            this.label10.AutoSize = true;
            this.label10.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label10.Location = new System.Drawing.Point(437, 11);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(58, 16);
            this.label10.TabIndex = 19;
            this.label10.Text = "Periodo";
            // 
            // ParcelatextBox
            // 
            this.ParcelatextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ParcelatextBox.Location = new System.Drawing.Point(367, 30);
            this.ParcelatextBox.Name = "ParcelatextBox";
            this.ParcelatextBox.Size = new System.Drawing.Size(61, 22);
            this.ParcelatextBox.TabIndex = 18;
            this.ParcelatextBox.Text = "1";
            this.ParcelatextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.ParcelatextBox.TextChanged += new System.EventHandler(this.ParcelatextBox_TextChanged);
            this.ParcelatextBox.KeyDown += new System.Windows.Forms.KeyEventHandler(this.EntertextBox_KeyDown);
            this.ParcelatextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.textBox_KeyPress);
            // 
            // label11
            // 
            this.label11.AutoSize = true;
            this.label11.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label11.Location = new System.Drawing.Point(371, 11);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(57, 16);
            this.label11.TabIndex = 17;
            this.label11.Text = "Parcela";
            // 
            // TitulosdataGridView
            // 
            this.TitulosdataGridView.AllowUserToAddRows = false;
            this.TitulosdataGridView.AllowUserToDeleteRows = false;
            this.TitulosdataGridView.AllowUserToResizeRows = false;
            this.TitulosdataGridView.BackgroundColor = System.Drawing.Color.White;
            this.TitulosdataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.TitulosdataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.TitulosdataGridView.Location = new System.Drawing.Point(14, 61);
            this.TitulosdataGridView.Name = "TitulosdataGridView";
            this.TitulosdataGridView.RowHeadersVisible = false;
            this.TitulosdataGridView.Size = new System.Drawing.Size(486, 150);
            this.TitulosdataGridView.TabIndex = 21;
            this.TitulosdataGridView.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.TitulosdataGridView_CellValidating);
            this.TitulosdataGridView.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TitulosdataGridView_KeyPress);
            // 
            // label12
            // 
            this.label12.AutoSize = true;
            this.label12.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label12.Location = new System.Drawing.Point(168, 33);
            this.label12.Name = "label12";
            this.label12.Size = new System.Drawing.Size(18, 16);
            this.label12.TabIndex = 22;
            this.label12.Text = "%";
            // 
            // label13
            // 
            this.label13.AutoSize = true;
            this.label13.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label13.Location = new System.Drawing.Point(250, 33);
            this.label13.Name = "label13";
            this.label13.Size = new System.Drawing.Size(18, 16);
            this.label13.TabIndex = 23;
            this.label13.Text = "%";
            // 
            // FormBoleto
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(10F, 19F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(521, 269);
            this.Controls.Add(this.label13);
            this.Controls.Add(this.label12);
            this.Controls.Add(this.TitulosdataGridView);
            this.Controls.Add(this.PeriodotextBox);
            this.Controls.Add(this.label10);
            this.Controls.Add(this.ParcelatextBox);
            this.Controls.Add(this.label11);
            this.Controls.Add(this.TotaltextBox);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.JurostextBox);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.AcrescimotextBox);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.ValortextBox);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.F9Button);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(5, 4, 5, 4);
            this.Name = "FormBoleto";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Geração de Boleto";
            this.Load += new System.EventHandler(this.FormBoleto_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormBoleto_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.TitulosdataGridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Variaveis

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.Button F9Button;
        internal System.Windows.Forms.Button F12Button;
        private System.Windows.Forms.Label label6;
        /// <summary>
        /// Typing is blocked by its KeyPress wiring; its text comes from _dValor at load, and it is
        /// reformatted on Validated.
        /// </summary>
        private System.Windows.Forms.TextBox ValortextBox;
        private System.Windows.Forms.TextBox AcrescimotextBox;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox JurostextBox;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.TextBox TotaltextBox;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox PeriodotextBox;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.TextBox ParcelatextBox;
        private System.Windows.Forms.Label label11;
        /// <summary>
        /// Holds the generated instalments; its columns are created in code by Desenhar, not by the
        /// designer.
        /// </summary>
        private System.Windows.Forms.DataGridView TitulosdataGridView;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label13;
				/// <summary>
				/// Not assigned by InitializeComponent, so it stays null and Dispose skips it.
				/// </summary>
				private System.ComponentModel.IContainer components;
	
				#endregion
			}
}
