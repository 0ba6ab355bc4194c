/*
 * Edits the settings of each ERP partner integration in a dialog with one tab page per partner
 * enum value that has a matching page; only the Nexus page is laid out. On Load,
 * CarregarIntegracao copies the caller-supplied _oIntegracoesCadastradas into the text boxes and
 * stores a tab-joined snapshot of every text box in _sGuardaDados. F12, by button or key, compares
 * a fresh snapshot with the stored one and, only when they differ, writes the screen back into the
 * list and hands it to _oConexao on a worker thread. F9 and most close attempts pass through one
 * confirmation that warns when the snapshot differs, while the system close command is diverted in
 * WndProc.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Drawing;
using System.Data;


using Auxiliares;
using ZenreRa;



namespace clsIntegracoes.Forms
{
    public class FormConfigIntegracoesERP : Form
    {
        /// <summary>
        /// Set true only after F9 confirms, so FormClosing lets the close through instead of asking
        /// again.
        /// </summary>
        private bool _bClose = false;
        /// <summary>
        /// Guards the first-activation focus logic, which is wired to both Activated and Shown, so
        /// it runs once whichever event comes first.
        /// </summary>
        private bool _bActivated = false;
        private ToolTip tpHelp = new ToolTip();

        /// <summary>
        /// Must be assigned by the caller before saving; the form never creates it, and GravarDados
        /// calls PutIntegracoesERP on it.
        /// </summary>
        public IntegracaoERP.Conexao.clsConexao _oConexao;

        /// <summary>
        /// Read by InputDadosTela on load and updated in place by GravarDados, which creates it
        /// when null, so the caller sees the saved entries afterwards.
        /// </summary>
        public List<IntegracaoERP.IntegracoesCadastradas> _oIntegracoesCadastradas;
        /// <summary>
        /// Created in Load and used only by ValoresDefault to fetch default values for the selected
        /// tab.
        /// </summary>
        private IntegracaoERP.Configuracao.Configuracao oConfiguracaoERP;
        /// <summary>
        /// Snapshot from MontaDadosString, taken after loading and after each successful save; any
        /// difference from a fresh snapshot counts as unsaved changes.
        /// </summary>
        private string _sGuardaDados;


        public FormConfigIntegracoesERP()
        {
            InitializeComponent();
            this.KeyPreview = true;
            // Mono with no window manager raises no Activated as the window shows, so Shown runs
            // the first activation's focus.
            this.Shown += FormConfigIntegracoesERP_Activated;

            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Configurar ERP Parceiros";

            // Called after InitializeComponent, so the designed size becomes the smallest size the
            // user can shrink the window to.
            MinimumSize = new Size(Width, Height);

            //Redimensiondar e fechar
            ControlBox = true;

            //Nao Mostrar na Barra de Tarefas
            ShowInTaskbar = false;

            //Redimensionar

            foreach (Control oControl in Controls)
            {
                // Only the form's direct children are visited, so the controls inside the tab page
                // keep their designer anchors.
                if (oControl is Label)
                {
                    (oControl as Label).Anchor = ((AnchorStyles.Left));
                }
                if (oControl is TextBox)
                {
                    (oControl as TextBox).Anchor = ((AnchorStyles.Left | AnchorStyles.Right));
                }
                if (oControl is Button)
                {
                    (oControl as Button).Anchor = ((AnchorStyles.Top | AnchorStyles.Left));
                }
                if (oControl is ComboBox)
                {
                    (oControl as ComboBox).Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }
            }

            // These explicit anchors run after the loop and replace whatever the loop gave the
            // frame labels and the buttons.
            tabControlIntegracoesERP.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblTopLine.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;

            lblMiddleLineBottom.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblBottomLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            llblValorPadrao.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            F9Button.Anchor = AnchorStyles.Bottom;
            F12Button.Anchor = AnchorStyles.Bottom;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                // Adds a class-style bit to the parameters used when the window handle is created.
                CreateParams parms = base.CreateParams;
                parms.ClassStyle |= 0x200;
                return parms;
            }
        }
        /// <summary>
        /// A system close command never reaches the base handler: MostrarDesktop is called instead
        /// and the window stays open; every other message is handled normally.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            const int WM_SYSCOMMAND = 0x0112;
            const int SC_CLOSE = 0xF060;

            if (m.Msg == WM_SYSCOMMAND)
            {
                int command = m.WParam.ToInt32();
                if (command == SC_CLOSE)
                {
                    Publicas.objAUX.MostrarDesktop();
                    return;
                }

            }

            base.WndProc(ref m);
        }
        #region Metodos
        /// <summary>
        /// Prepares the flag boxes, fills each partner tab from the stored list and finally records
        /// the snapshot, so later comparisons start from the loaded values.
        /// </summary>
        private void CarregarIntegracao()
        {
            try
            {
                //HELP DO TEXTO
                tpHelp.SetToolTip(TextBox_NX_Produtos, @"S - (ATIVO)" + '\n' + "N - (INATIVO)");
                tpHelp.SetToolTip(TextBox_NX_Vendas, @"S - (ATIVO)" + '\n' + "N - (INATIVO)");
                tpHelp.SetToolTip(tEdit_NX_TimeOutProdutos, @"Informar em MileSegundos" + '\n' + "(1000 = 1s)");
                tpHelp.SetToolTip(tEdit_NX_TimeOutVendas, @"Informar em MileSegundos" + '\n' + "(1000 = 1s)");

                //CAIXA ALTA
                TextBox_NX_Produtos.CharacterCasing = CharacterCasing.Upper;
                TextBox_NX_Vendas.CharacterCasing = CharacterCasing.Upper;

                //TAMANHO MAXIMO
                TextBox_NX_Produtos.MaxLength = 1;
                // Overrides the designer's 200, so each flag box holds a single character, S or N.
                TextBox_NX_Vendas.MaxLength = 1;

                // The page lookup is by key, which WinForms compares case-insensitively, so the
                // enum value Nexus gives "tabPageNEXUS" and finds tabPageNexus; values without a
                // page are skipped.
                foreach (Enum eItem in (Enum.GetValues(typeof(Publicas.enumERPParceiros))))
                {
                    string sDscIntegracao = eItem.ToString();

                    int iPosicao = tabControlIntegracoesERP.TabPages.IndexOfKey("tabPage" + sDscIntegracao.ToUpper());
                    if (iPosicao > -1)
                    {
                        tabControlIntegracoesERP.Visible = true;
                        // The tab text is set to the enum name because GravarDados, ValidarDados
                        // and ValoresDefault parse it back into the enum.
                        tabControlIntegracoesERP.TabPages[iPosicao].Text = sDscIntegracao;

                        InputDadosTela(sDscIntegracao, _oIntegracoesCadastradas);
                    }
                }

                //GUARDA O CONTEUDO DAS VARIAVEIS PARA COMPARAR POSTERIORMENTE SE ALTEROU ALGO
                _sGuardaDados = MontaDadosString();

            }
            catch (Exception ex)
            {
                MessageBox.Show("CarregarIntegracao: " + '\n' + ex.Message);
            }
        }
        /// <summary>
        /// Shows a progress message, copies the Nexus controls into the matching list entry and
        /// sends the whole list to the connection; any failure is rethrown with a "GravarDados"
        /// prefix for GravarDadosAsync to display.
        /// </summary>
        private async Task GravarDados()
        {

            string sCodIntegracao;

            Auxiliares.clsMensagem oMSG = null;
            try
            {
                oMSG = new Auxiliares.clsMensagem();
                oMSG.Mensagem("Gravando Dados !");

                // Waits 100 ms on a pool thread before any work starts.
                await Task.Run(() => { System.Threading.Thread.Sleep(100); });

                sCodIntegracao = "";

                String sDscIntegracao = "";

                if (ValidarDados())
                {
                    foreach (TabPage oTabPage in tabControlIntegracoesERP.TabPages)
                    {
                        int iPos = -1;

                        sDscIntegracao = oTabPage.Text;

                        #region FAZ NADA P/SER REDUNDANTE

                        // Only the Nexus tab reaches the copy below; any other partner value skips
                        // to the next tab through continue.
                        switch (clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao))
                        {
                            //AQUI DA PARA INICIALIZAR ALGUMAS VARIAVEIS
                            case Publicas.enumERPParceiros.Nexus:
                                // The entry key is the enum's description, not the tab text, and
                                // it is what FindIndex matches below.
                                sCodIntegracao = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao));
                                break;
                            default:
                                continue;
                        }
                        #endregion

                        //SE NÃO HOUVER LISTA, CRIA
                        if (_oIntegracoesCadastradas == null)
                            _oIntegracoesCadastradas = new List<IntegracaoERP.IntegracoesCadastradas>();
                        else
                            iPos = _oIntegracoesCadastradas.FindIndex(oItem => oItem.Codigo == sCodIntegracao);

                        ///SE NÃO EXISTE CRIA
                        if (iPos < 0)
                        {
                            // A new entry is appended and its index is Count - 1; for example,
                            // with two entries stored, the new one sits at index 2.
                            _oIntegracoesCadastradas.Add(new IntegracaoERP.IntegracoesCadastradas());
                            iPos = _oIntegracoesCadastradas.Count() - 1;
                        }

                        _oIntegracoesCadastradas[iPos].Descricao = sDscIntegracao;
                        _oIntegracoesCadastradas[iPos].Codigo = sCodIntegracao;
                        // The integration counts as active when either flag is S: Produtos "S" and
                        // Vendas "N" give Ativo "S"; two "N" flags give "N".
                        _oIntegracoesCadastradas[iPos].Ativo = (TextBox_NX_Produtos.Text == "S"
                                                                || TextBox_NX_Vendas.Text == "S" ? "S" : "N");
                        _oIntegracoesCadastradas[iPos].Produtos = TextBox_NX_Produtos.Text.Trim();
                        // int.Parse throws on an empty or non-numeric timeout, which aborts the
                        // save before PutIntegracoesERP is reached.
                        _oIntegracoesCadastradas[iPos].TimeOutProdutos = int.Parse(tEdit_NX_TimeOutProdutos.Text.Trim());
                        _oIntegracoesCadastradas[iPos].Vendas = TextBox_NX_Vendas.Text.Trim();
                        _oIntegracoesCadastradas[iPos].TimeOutVendas= int.Parse(tEdit_NX_TimeOutVendas.Text.Trim());

                        _oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes = new IntegracaoERP.DadosBancoIntegracoes()
                        {
                            sHost = TextBox_NX_BDHost.Text,
                            sPorta = TextBox_NX_BDPorta.Text,
                            sSchema = TextBox_NX_BDSchema.Text,
                            sBanco = TextBox_NX_BDBanco.Text,
                            sSenha = TextBox_NX_BDSenha.Text,
                            sUsuario = TextBox_NX_BDUsuario.Text,
                        };
                    }
                }

                if (_oIntegracoesCadastradas != null)
                {
                    // The connection call runs off the UI thread; the list is handed over as it
                    // is, with no copy made here.
                    await Task.Run(() => 
                    {
                        _oConexao.PutIntegracoesERP(_oIntegracoesCadastradas);
                    });
                }
            }
            catch (Exception ex)
            {
                throw new Exception("GravarDados: " + '\n' + ex.Message);
            }
            finally
            {
                // Closes the progress message on every path, including failures, and waits for its
                // task to finish.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }
        }

        /// <summary>
        /// Saves only when the screen differs from the snapshot and refreshes the snapshot only
        /// after a successful save, so a failed save still counts as unsaved for F9.
        /// </summary>
        private async void GravarDadosAsync()
        {
            try
            {
                if (_sGuardaDados != MontaDadosString())
                {
                    await GravarDados();

                    //GUARDA O CONTEUDO DAS VARIAVEIS PARA COMPARAR POSTERIORMENTE SE ALTEROU ALGO
                    _sGuardaDados = MontaDadosString();
                }
            }
            catch (Exception ex)
            {
                // Exceptions from GravarDados end here, because F12Button_Click does not await
                // this method.
                MessageBox.Show(this, "GravarDadosAsync: " + '\n' + ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Re-enables the buttons that F12Button_Click disabled, whether or not a save took
                // place.
                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }

        /// <summary>
        /// Fills the Nexus controls from the entry whose Descricao equals the tab text; with a null
        /// list or no match the controls keep their current text.
        /// </summary>
        private void InputDadosTela(String sDscIntegracao, List<IntegracaoERP.IntegracoesCadastradas> oIntegracoesCadastradas)
        {
            int iPos = -1;

            #region FAZ NADA P/SER REDUNDANTE

            switch (clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao))
            {

                case Publicas.enumERPParceiros.Nexus:
                    if (oIntegracoesCadastradas != null)
                        iPos = oIntegracoesCadastradas.FindIndex(oItem => oItem.Descricao == sDscIntegracao);

                    if (iPos > -1)
                    {
                        TextBox_NX_Produtos.Text = oIntegracoesCadastradas[iPos].Produtos;
                        tEdit_NX_TimeOutProdutos.Text = oIntegracoesCadastradas[iPos].TimeOutProdutos.ToString();

                        // Database fields are filled only when the entry has connection data;
                        // otherwise they keep what they showed.
                        if (oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes != null)
                        {
                            TextBox_NX_BDBanco.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sBanco;
                            TextBox_NX_BDHost.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sHost;
                            TextBox_NX_BDPorta.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sPorta;
                            TextBox_NX_BDSchema.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sSchema;
                            TextBox_NX_BDSenha.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sSenha;
                            TextBox_NX_BDUsuario.Text = oIntegracoesCadastradas[iPos].oDadosBancoIntegracoes.sUsuario;
                        }
                        TextBox_NX_Vendas.Text = oIntegracoesCadastradas[iPos].Vendas;
                        tEdit_NX_TimeOutVendas.Text = oIntegracoesCadastradas[iPos].TimeOutVendas.ToString();
                    }
                    break;
                default:
                    break;
            }
            #endregion
        }
        /// <summary>
        /// Builds the change-detection snapshot: every text box's Text followed by a tab, in
        /// control-collection order; for example, boxes holding "S" and "" give "S\t\t".
        /// </summary>
        private String MontaDadosString()
        {
            String sRetorno = "";
            MontarStringConteudo(this.Controls, ref sRetorno);

            return sRetorno;
        }
        /// <summary>
        /// Recurses into tab controls and tab pages; a TabControl also falls into the else branch
        /// but adds nothing since it is not a TextBox.
        /// </summary>
        private void MontarStringConteudo(Control.ControlCollection oControls, ref String sDados)
        {
            foreach (Control oControl in oControls)
            {
                if (oControl is TabControl)
                    MontarStringConteudo((oControl as TabControl).Controls, ref sDados);
                if (oControl is TabPage)
                    MontarStringConteudo((oControl as TabPage).Controls, ref sDados);
                else
                {
                    if (oControl is TextBox)
                    {
                        sDados += oControl.Text + "\t";
                    }
                }
            }
        }
        /// <summary>
        /// Visits each tab and parses its text into the enum; with no partner-specific checks the
        /// result is true, and any exception from the loop is rethrown to GravarDados.
        /// </summary>
        private bool ValidarDados()
        {
            bool bRetorno = true;
            String sDscIntegracao;

            try
            {
                foreach (TabPage oTabPage in tabControlIntegracoesERP.TabPages)
                {
                    sDscIntegracao = oTabPage.Text;
                    switch (clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao))
                    {
                        default:
                            break;
                    }
                }
            }
            catch (Exception)
            {
                bRetorno = false;
                throw;
            }
            return bRetorno;
        }
        /// <summary>
        /// Asks the configuration object for the selected tab's defaults and shows them; the
        /// snapshot is left as it was, so the defaults count as unsaved changes until F12.
        /// </summary>
        private void ValoresDefault()
        {
            try
            {
                
                //PEGA VALOR PADRÃO
                IntegracaoERP.IntegracoesCadastradas odadosIntegraceoCadastradas = null;
                
                String sDscIntegracao = "";

                //PEGA A DESCRIÇÃO DO TAB QUE ESTÁ SENDO USADO
                sDscIntegracao = this.tabControlIntegracoesERP.SelectedTab.Text;

                // The defaults arrive through the ref argument; when it stays null nothing on
                // screen changes.
                oConfiguracaoERP.DadosConfiguracaoDefault(
                                clsEnum.ToEnumFromString<Publicas.enumERPParceiros>(sDscIntegracao)
                                , ref odadosIntegraceoCadastradas);

                //CHAMA A ROTINA PARA PREENCHER OS DADOS NA TELA
                if (odadosIntegraceoCadastradas != null)
                {
                    //E PASSA PARA LISTA P/INFORMAR NA TELA
                    InputDadosTela(sDscIntegracao, new List<IntegracaoERP.IntegracoesCadastradas>() { odadosIntegraceoCadastradas });
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ValoresDefault: " + ex.Message);
            }
        }
        
        #endregion

        #region Botões
        /// <summary>
        /// Also reached from the F9 key and from FormClosing; the Enabled check keeps a second
        /// press from running while the first is still active.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F9Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;

                    DialogResult drMSGOk2 = DialogResult.Yes;

                    if (_sGuardaDados != MontaDadosString())
                    {
                        // Button2 makes No the default, so pressing Enter keeps the dialog open.
                        drMSGOk2 =
                            MessageBox.Show(this, "Os Dados Alterados Serão Ignorados !" + '\n' + "Confirma ?", "Atenção",
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                MessageBoxDefaultButton.Button2);
                    }
                    if (drMSGOk2 == DialogResult.Yes)
                    {
                        // Set before Close so the FormClosing handler sees the confirmed close and
                        // does not ask again.
                        this._bClose = true;
                        this.Close();
                    }
                    else
                    {
                        F9Button.Enabled = true;
                        F12Button.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);

                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }
        /// <summary>
        /// Disables both buttons and starts the save without awaiting it; GravarDadosAsync
        /// re-enables them when it finishes.
        /// </summary>
        private void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F12Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;

                    GravarDadosAsync();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);

                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }
        #endregion

        #region Eventos

        private void FormConfigIntegracoesERP_Activated(object sender, EventArgs e)
        {

            if (!_bActivated)
            {
                _bActivated = true;

                // With a single page the Produtos flag box gets focus directly; otherwise focus is
                // moved back and forward with Shift+Tab then Tab.
                if (this.tabControlIntegracoesERP.TabPages.Count == 1)
                {
                    this.TextBox_NX_Produtos.Select();
                }
                else
                {
                    SendKeys.SendWait("+{TAB}");
                    SendKeys.SendWait("{TAB}");
                }
            }
        }
        /// <summary>
        /// Any close not started by a confirmed F9 runs the F9 logic and is cancelled when the user
        /// answers No.
        /// </summary>
        private void FormConfigIntegracoesERP_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!_bClose)
            {
                F9Button_Click(null, new EventArgs());
                e.Cancel = (! _bClose);
            }
        }
        /// <summary>
        /// KeyPreview lets the form see these keys before the focused control; only unmodified keys
        /// are handled.
        /// </summary>
        private void FormConfigIntegracoesERP_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Modifiers == Keys.None)
            {
                switch (e.KeyCode)
                {
                    case Keys.Enter:
                        Control cControl = null;
                        bool bJump = true;

                        cControl = this.ActiveControl;

                        if (bJump)
                        {
                            // Suppressing Enter keeps it from reaching the control, and focus
                            // moves to the next tab stop, wrapping around and entering nested
                            // containers.
                            e.SuppressKeyPress = true;
                            e.Handled = true;
                        }
                        if (bJump)
                            this.SelectNextControl(this.ActiveControl, true, true, true, true);

                        break;
                    case Keys.F9:
                        F9Button_Click(sender, e);
                        break;
                    case Keys.F12:
                        F12Button_Click(sender, e);
                        break;
                    default:
                        break;
                }
            }
        }
        /// <summary>
        /// Limits the two flag boxes to S or N in either case: 's' passes and appears as 'S'
        /// through upper casing, 'x' and '5' are rejected, and control keys such as Backspace pass.
        /// </summary>
        private void FormConfigIntegracoesERP_KeyPress(object sender, KeyPressEventArgs e)
        {
            //ActiveControl  é o controle que está 'Em Foco'
            if ((this.ActiveControl is TextBox))
            {
                switch ((this.ActiveControl as TextBox).Name.ToUpper())
                {
                    case "TEXTBOX_NX_PRODUTOS":
                    case "TEXTBOX_NX_VENDAS":
                        if ((!Char.IsControl(e.KeyChar)))
                        {
                            if (Char.IsLetter(e.KeyChar))
                            {
                                // Letters are accepted only when their upper-case form is in the
                                // ";"-separated list "S;N;".
                                if (!Publicas.objSTR.InList(e.KeyChar.ToString().ToUpper(), "S;N;", ";"))
                                {
                                    e.Handled = true;
                                }
                            }
                            else
                            {
                                e.Handled = true;
                            }
                        };
                        break;
                }
            }


        }
        /// <summary>
        /// Creates the configuration object before loading, since ValoresDefault depends on it.
        /// </summary>
        private void FormConfigIntegracoesERP_Load(object sender, EventArgs e)
        {
            this.oConfiguracaoERP = new IntegracaoERP.Configuracao.Configuracao();

            _bClose = false;
            CarregarIntegracao();
        }
        #endregion

        #region LINK LABELS
        private void llblValorPadrao_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            ValoresDefault();
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the frame lines, buttons and the Nexus page; the page name tabPageNexus must keep
        /// matching the key lookup in CarregarIntegracao.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormConfigIntegracoesERP));
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.llblValorPadrao = new System.Windows.Forms.LinkLabel();
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.tabControlIntegracoesERP = new System.Windows.Forms.TabControl();
            this.tabPageNexus = new System.Windows.Forms.TabPage();
            this.tEdit_NX_TimeOutVendas = new ZenreRa.TEdit(this.components);
            this.Label_NX_TimeOutVendas = new System.Windows.Forms.Label();
            this.tEdit_NX_TimeOutProdutos = new ZenreRa.TEdit(this.components);
            this.Label_NX_TimeOutProdutos = new System.Windows.Forms.Label();
            this.TextBox_NX_Vendas = new System.Windows.Forms.TextBox();
            this.Label_NX_Vendas = new System.Windows.Forms.Label();
            this.TextBox_NX_BDSchema = new System.Windows.Forms.TextBox();
            this.Label_NX_Schema = new System.Windows.Forms.Label();
            this.TextBox_NX_BDPorta = new System.Windows.Forms.TextBox();
            this.Label_NX_Porta = new System.Windows.Forms.Label();
            this.TextBox_NX_BDHost = new System.Windows.Forms.TextBox();
            this.Label_NX_Host = new System.Windows.Forms.Label();
            this.TextBox_NX_Produtos = new System.Windows.Forms.TextBox();
            this.Label_NX_Produtos = new System.Windows.Forms.Label();
            this.TextBox_NX_BDBanco = new System.Windows.Forms.TextBox();
            this.Label_NX_Banco = new System.Windows.Forms.Label();
            this.TextBox_NX_BDSenha = new System.Windows.Forms.TextBox();
            this.TextBox_NX_BDUsuario = new System.Windows.Forms.TextBox();
            this.Label_NX_Senha = new System.Windows.Forms.Label();
            this.Label_NX_Usuario = new System.Windows.Forms.Label();
            this.tabControlIntegracoesERP.SuspendLayout();
            this.tabPageNexus.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(13, 324);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(637, 2);
            this.lblMiddleLineBottom.TabIndex = 3;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(14, 375);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(637, 2);
            this.lblBottomLine.TabIndex = 4;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(13, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(637, 2);
            this.lblTopLine.TabIndex = 0;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(648, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 365);
            this.lblRightLine.TabIndex = 1;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(13, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 366);
            this.lblLeftLine.TabIndex = 2;
            // 
            // llblValorPadrao
            // 
            this.llblValorPadrao.AutoSize = true;
            this.llblValorPadrao.Location = new System.Drawing.Point(13, 250);
            this.llblValorPadrao.Name = "llblValorPadrao";
            this.llblValorPadrao.Size = new System.Drawing.Size(68, 13);
            this.llblValorPadrao.TabIndex = 20;
            this.llblValorPadrao.TabStop = true;
            this.llblValorPadrao.Text = "Valor Padrão";
            this.llblValorPadrao.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblValorPadrao_LinkClicked);
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(339, 335);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(75, 31);
            this.F12Button.TabIndex = 6;
            this.F12Button.Text = "F12";
            this.F12Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F12Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F12Button.UseVisualStyleBackColor = true;
            this.F12Button.Click += new System.EventHandler(this.F12Button_Click);
            // 
            // F9Button
            // 
            this.F9Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F9Button.Image = ((System.Drawing.Image)(resources.GetObject("F9Button.Image")));
            this.F9Button.Location = new System.Drawing.Point(247, 335);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 5;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // tabControlIntegracoesERP
            // 
            this.tabControlIntegracoesERP.Controls.Add(this.tabPageNexus);
            this.tabControlIntegracoesERP.Location = new System.Drawing.Point(25, 22);
            this.tabControlIntegracoesERP.Name = "tabControlIntegracoesERP";
            this.tabControlIntegracoesERP.SelectedIndex = 0;
            this.tabControlIntegracoesERP.Size = new System.Drawing.Size(617, 295);
            this.tabControlIntegracoesERP.TabIndex = 0;
            // 
            // tabPageNexus
            // 
            this.tabPageNexus.Controls.Add(this.tEdit_NX_TimeOutVendas);
            this.tabPageNexus.Controls.Add(this.Label_NX_TimeOutVendas);
            this.tabPageNexus.Controls.Add(this.tEdit_NX_TimeOutProdutos);
            this.tabPageNexus.Controls.Add(this.Label_NX_TimeOutProdutos);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_Vendas);
            this.tabPageNexus.Controls.Add(this.Label_NX_Vendas);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDSchema);
            this.tabPageNexus.Controls.Add(this.Label_NX_Schema);
            this.tabPageNexus.Controls.Add(this.llblValorPadrao);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDPorta);
            this.tabPageNexus.Controls.Add(this.Label_NX_Porta);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDHost);
            this.tabPageNexus.Controls.Add(this.Label_NX_Host);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_Produtos);
            this.tabPageNexus.Controls.Add(this.Label_NX_Produtos);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDBanco);
            this.tabPageNexus.Controls.Add(this.Label_NX_Banco);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDSenha);
            this.tabPageNexus.Controls.Add(this.TextBox_NX_BDUsuario);
            this.tabPageNexus.Controls.Add(this.Label_NX_Senha);
            this.tabPageNexus.Controls.Add(this.Label_NX_Usuario);
            this.tabPageNexus.Location = new System.Drawing.Point(4, 22);
            this.tabPageNexus.Name = "tabPageNexus";
            this.tabPageNexus.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageNexus.Size = new System.Drawing.Size(609, 269);
            this.tabPageNexus.TabIndex = 0;
            this.tabPageNexus.Text = "Nexus";
            this.tabPageNexus.UseVisualStyleBackColor = true;
            // 
            // tEdit_NX_TimeOutVendas
            // 
            this.tEdit_NX_TimeOutVendas.Decimais = 0;
            this.tEdit_NX_TimeOutVendas.InputType = global::ZenreRa.TEdit._ITipo.Integer;
            this.tEdit_NX_TimeOutVendas.Location = new System.Drawing.Point(416, 35);
            this.tEdit_NX_TimeOutVendas.MaxLength = 8;
            this.tEdit_NX_TimeOutVendas.Name = "tEdit_NX_TimeOutVendas";
            this.tEdit_NX_TimeOutVendas.Negativo = false;
            this.tEdit_NX_TimeOutVendas.Size = new System.Drawing.Size(100, 20);
            this.tEdit_NX_TimeOutVendas.TabIndex = 7;
            this.tEdit_NX_TimeOutVendas.Text = "0";
            this.tEdit_NX_TimeOutVendas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // Label_NX_TimeOutVendas
            // 
            this.Label_NX_TimeOutVendas.AutoSize = true;
            this.Label_NX_TimeOutVendas.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_TimeOutVendas.Location = new System.Drawing.Point(296, 37);
            this.Label_NX_TimeOutVendas.Name = "Label_NX_TimeOutVendas";
            this.Label_NX_TimeOutVendas.Size = new System.Drawing.Size(104, 15);
            this.Label_NX_TimeOutVendas.TabIndex = 6;
            this.Label_NX_TimeOutVendas.Text = "Time-Out Vendas";
            this.Label_NX_TimeOutVendas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // tEdit_NX_TimeOutProdutos
            // 
            this.tEdit_NX_TimeOutProdutos.Decimais = 0;
            this.tEdit_NX_TimeOutProdutos.InputType = global::ZenreRa.TEdit._ITipo.Integer;
            this.tEdit_NX_TimeOutProdutos.Location = new System.Drawing.Point(137, 35);
            this.tEdit_NX_TimeOutProdutos.MaxLength = 8;
            this.tEdit_NX_TimeOutProdutos.Name = "tEdit_NX_TimeOutProdutos";
            this.tEdit_NX_TimeOutProdutos.Negativo = false;
            this.tEdit_NX_TimeOutProdutos.Size = new System.Drawing.Size(100, 20);
            this.tEdit_NX_TimeOutProdutos.TabIndex = 3;
            this.tEdit_NX_TimeOutProdutos.Text = "0";
            this.tEdit_NX_TimeOutProdutos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // Label_NX_TimeOutProdutos
            // 
            this.Label_NX_TimeOutProdutos.AutoSize = true;
            this.Label_NX_TimeOutProdutos.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_TimeOutProdutos.Location = new System.Drawing.Point(17, 37);
            this.Label_NX_TimeOutProdutos.Name = "Label_NX_TimeOutProdutos";
            this.Label_NX_TimeOutProdutos.Size = new System.Drawing.Size(114, 15);
            this.Label_NX_TimeOutProdutos.TabIndex = 2;
            this.Label_NX_TimeOutProdutos.Text = "Time-Out Produtos";
            this.Label_NX_TimeOutProdutos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_Vendas
            // 
            this.TextBox_NX_Vendas.Location = new System.Drawing.Point(357, 11);
            this.TextBox_NX_Vendas.MaxLength = 200;
            this.TextBox_NX_Vendas.Name = "TextBox_NX_Vendas";
            this.TextBox_NX_Vendas.Size = new System.Drawing.Size(31, 20);
            this.TextBox_NX_Vendas.TabIndex = 5;
            // 
            // Label_NX_Vendas
            // 
            this.Label_NX_Vendas.AutoSize = true;
            this.Label_NX_Vendas.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Vendas.ForeColor = System.Drawing.Color.Blue;
            this.Label_NX_Vendas.Location = new System.Drawing.Point(292, 13);
            this.Label_NX_Vendas.Name = "Label_NX_Vendas";
            this.Label_NX_Vendas.Size = new System.Drawing.Size(49, 15);
            this.Label_NX_Vendas.TabIndex = 4;
            this.Label_NX_Vendas.Text = "Vendas";
            this.Label_NX_Vendas.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_BDSchema
            // 
            this.TextBox_NX_BDSchema.Location = new System.Drawing.Point(296, 178);
            this.TextBox_NX_BDSchema.MaxLength = 200;
            this.TextBox_NX_BDSchema.Name = "TextBox_NX_BDSchema";
            this.TextBox_NX_BDSchema.Size = new System.Drawing.Size(100, 20);
            this.TextBox_NX_BDSchema.TabIndex = 19;
            // 
            // Label_NX_Schema
            // 
            this.Label_NX_Schema.AutoSize = true;
            this.Label_NX_Schema.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Schema.Location = new System.Drawing.Point(176, 180);
            this.Label_NX_Schema.Name = "Label_NX_Schema";
            this.Label_NX_Schema.Size = new System.Drawing.Size(54, 15);
            this.Label_NX_Schema.TabIndex = 18;
            this.Label_NX_Schema.Text = "Schema";
            this.Label_NX_Schema.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_BDPorta
            // 
            this.TextBox_NX_BDPorta.Location = new System.Drawing.Point(296, 156);
            this.TextBox_NX_BDPorta.MaxLength = 200;
            this.TextBox_NX_BDPorta.Name = "TextBox_NX_BDPorta";
            this.TextBox_NX_BDPorta.Size = new System.Drawing.Size(61, 20);
            this.TextBox_NX_BDPorta.TabIndex = 17;
            // 
            // Label_NX_Porta
            // 
            this.Label_NX_Porta.AutoSize = true;
            this.Label_NX_Porta.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Porta.Location = new System.Drawing.Point(176, 158);
            this.Label_NX_Porta.Name = "Label_NX_Porta";
            this.Label_NX_Porta.Size = new System.Drawing.Size(38, 15);
            this.Label_NX_Porta.TabIndex = 16;
            this.Label_NX_Porta.Text = "Porta";
            this.Label_NX_Porta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_BDHost
            // 
            this.TextBox_NX_BDHost.Location = new System.Drawing.Point(296, 68);
            this.TextBox_NX_BDHost.MaxLength = 200;
            this.TextBox_NX_BDHost.Name = "TextBox_NX_BDHost";
            this.TextBox_NX_BDHost.Size = new System.Drawing.Size(137, 20);
            this.TextBox_NX_BDHost.TabIndex = 9;
            // 
            // Label_NX_Host
            // 
            this.Label_NX_Host.AutoSize = true;
            this.Label_NX_Host.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Host.Location = new System.Drawing.Point(176, 70);
            this.Label_NX_Host.Name = "Label_NX_Host";
            this.Label_NX_Host.Size = new System.Drawing.Size(33, 15);
            this.Label_NX_Host.TabIndex = 8;
            this.Label_NX_Host.Text = "Host";
            this.Label_NX_Host.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_Produtos
            // 
            this.TextBox_NX_Produtos.Location = new System.Drawing.Point(78, 11);
            this.TextBox_NX_Produtos.MaxLength = 200;
            this.TextBox_NX_Produtos.Name = "TextBox_NX_Produtos";
            this.TextBox_NX_Produtos.Size = new System.Drawing.Size(31, 20);
            this.TextBox_NX_Produtos.TabIndex = 1;
            // 
            // Label_NX_Produtos
            // 
            this.Label_NX_Produtos.AutoSize = true;
            this.Label_NX_Produtos.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Produtos.ForeColor = System.Drawing.Color.Blue;
            this.Label_NX_Produtos.Location = new System.Drawing.Point(13, 13);
            this.Label_NX_Produtos.Name = "Label_NX_Produtos";
            this.Label_NX_Produtos.Size = new System.Drawing.Size(59, 15);
            this.Label_NX_Produtos.TabIndex = 0;
            this.Label_NX_Produtos.Text = "Produtos";
            this.Label_NX_Produtos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_BDBanco
            // 
            this.TextBox_NX_BDBanco.Location = new System.Drawing.Point(296, 134);
            this.TextBox_NX_BDBanco.MaxLength = 200;
            this.TextBox_NX_BDBanco.Name = "TextBox_NX_BDBanco";
            this.TextBox_NX_BDBanco.Size = new System.Drawing.Size(100, 20);
            this.TextBox_NX_BDBanco.TabIndex = 15;
            // 
            // Label_NX_Banco
            // 
            this.Label_NX_Banco.AutoSize = true;
            this.Label_NX_Banco.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Banco.Location = new System.Drawing.Point(176, 136);
            this.Label_NX_Banco.Name = "Label_NX_Banco";
            this.Label_NX_Banco.Size = new System.Drawing.Size(43, 15);
            this.Label_NX_Banco.TabIndex = 14;
            this.Label_NX_Banco.Text = "Banco";
            this.Label_NX_Banco.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox_NX_BDSenha
            // 
            this.TextBox_NX_BDSenha.Location = new System.Drawing.Point(296, 112);
            this.TextBox_NX_BDSenha.MaxLength = 200;
            this.TextBox_NX_BDSenha.Name = "TextBox_NX_BDSenha";
            this.TextBox_NX_BDSenha.Size = new System.Drawing.Size(100, 20);
            this.TextBox_NX_BDSenha.TabIndex = 13;
            // 
            // TextBox_NX_BDUsuario
            // 
            this.TextBox_NX_BDUsuario.Location = new System.Drawing.Point(296, 90);
            this.TextBox_NX_BDUsuario.MaxLength = 200;
            this.TextBox_NX_BDUsuario.Name = "TextBox_NX_BDUsuario";
            this.TextBox_NX_BDUsuario.Size = new System.Drawing.Size(100, 20);
            this.TextBox_NX_BDUsuario.TabIndex = 11;
            // 
            // Label_NX_Senha
            // 
            this.Label_NX_Senha.AutoSize = true;
            this.Label_NX_Senha.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Senha.Location = new System.Drawing.Point(176, 114);
            this.Label_NX_Senha.Name = "Label_NX_Senha";
            this.Label_NX_Senha.Size = new System.Drawing.Size(43, 15);
            this.Label_NX_Senha.TabIndex = 12;
            this.Label_NX_Senha.Text = "Senha";
            this.Label_NX_Senha.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Label_NX_Usuario
            // 
            this.Label_NX_Usuario.AutoSize = true;
            this.Label_NX_Usuario.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label_NX_Usuario.Location = new System.Drawing.Point(176, 92);
            this.Label_NX_Usuario.Name = "Label_NX_Usuario";
            this.Label_NX_Usuario.Size = new System.Drawing.Size(51, 15);
            this.Label_NX_Usuario.TabIndex = 10;
            this.Label_NX_Usuario.Text = "Usuário";
            this.Label_NX_Usuario.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // FormConfigIntegracoesERP
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(661, 383);
            this.Controls.Add(this.tabControlIntegracoesERP);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.F9Button);
            this.Name = "FormConfigIntegracoesERP";
            this.Text = "FormConfigIntegracoesERP";
            this.Activated += new System.EventHandler(this.FormConfigIntegracoesERP_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormConfigIntegracoesERP_FormClosing);
            this.Load += new System.EventHandler(this.FormConfigIntegracoesERP_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormConfigIntegracoesERP_KeyDown);
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.FormConfigIntegracoesERP_KeyPress);
            this.tabControlIntegracoesERP.ResumeLayout(false);
            this.tabPageNexus.ResumeLayout(false);
            this.tabPageNexus.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label lblMiddleLineBottom;
        private System.Windows.Forms.Label lblBottomLine;
        private System.Windows.Forms.Label lblTopLine;
        private System.Windows.Forms.Label lblRightLine;
        private System.Windows.Forms.Label lblLeftLine;
        private System.Windows.Forms.LinkLabel llblValorPadrao;
        private System.Windows.Forms.TabControl tabControlIntegracoesERP;
        private System.Windows.Forms.TabPage tabPageNexus;
        private System.Windows.Forms.Label Label_NX_TimeOutProdutos;
        private System.Windows.Forms.TextBox TextBox_NX_Vendas;
        private System.Windows.Forms.Label Label_NX_Vendas;
        private System.Windows.Forms.TextBox TextBox_NX_BDSchema;
        private System.Windows.Forms.Label Label_NX_Schema;
        private System.Windows.Forms.TextBox TextBox_NX_BDPorta;
        private System.Windows.Forms.Label Label_NX_Porta;
        private System.Windows.Forms.TextBox TextBox_NX_BDHost;
        private System.Windows.Forms.Label Label_NX_Host;
        private System.Windows.Forms.TextBox TextBox_NX_Produtos;
        private System.Windows.Forms.Label Label_NX_Produtos;
        private System.Windows.Forms.TextBox TextBox_NX_BDBanco;
        private System.Windows.Forms.Label Label_NX_Banco;
        private System.Windows.Forms.TextBox TextBox_NX_BDSenha;
        private System.Windows.Forms.TextBox TextBox_NX_BDUsuario;
        private System.Windows.Forms.Label Label_NX_Senha;
        private System.Windows.Forms.Label Label_NX_Usuario;
        /// <summary>
        /// The two timeout editors are read with int.Parse when saving, so their text must be a
        /// whole number.
        /// </summary>
        private TEdit tEdit_NX_TimeOutProdutos;
        private TEdit tEdit_NX_TimeOutVendas;
        private System.Windows.Forms.Label Label_NX_TimeOutVendas;
        private System.Windows.Forms.Button F12Button;
        private System.Windows.Forms.Button F9Button;
        /// <summary>
        /// Holds the components created with it, such as the timeout editors, and is disposed in
        /// Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
    }

}
