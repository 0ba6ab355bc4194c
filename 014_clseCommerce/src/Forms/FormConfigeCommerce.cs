/*
 * Shows a configuration screen for the entries of _oEcommerce.Ativos, lets the user edit the
 * selected entry's connection settings, and writes them back through DadosConfiguracao and
 * DadosConfiguracaoGeral. The combo box's Enabled state doubles as the mode flag. DesenharTela
 * with bExibir true gives display mode (fields disabled, combo usable), and with false gives edit
 * mode (fields enabled, combo locked). F12 therefore moves from display to edit and from edit to
 * save, while F9 cancels an edit or closes. Every platform reuses the same numbered labels, text
 * boxes and check boxes, retitled per case, and Visivel shows the first N of each by parsing the
 * digits in control names. _sGuardaDados holds a tab-joined snapshot taken after each draw, and
 * comparing it with MontaDadosString decides whether a save or a discard warning is needed.
 */
namespace clseCommerce.Forms
{
	using System;
	using System.ComponentModel;
	using System.Diagnostics;
	using System.Drawing;
	using System.Runtime.CompilerServices;
	using System.Threading.Tasks;
	using System.Windows.Forms;
    using Auxiliares;
    using clseCommerce.Classes;

    public class FormConfigeCommerce : Form
	{
        /// <summary>
        /// Must be assigned by the caller before the form loads. Load calls CarregaCombo, which
        /// dereferences it, and every draw, save and default read goes through it. The same
        /// instance is handed to FormConfigCorreios, so that dialog works on the same in-memory
        /// entries this form edits.
        /// </summary>
        public eCommerce _oEcommerce;
        
        /// <summary>
        /// Set to true only by F9Button_Click in display mode. FormConfigeCommerce_FormClosing
        /// cancels any close while it is still false, so F9 in display mode is the only way a close
        /// goes through.
        /// </summary>
        private bool _bClose;

        private bool _bActivated;

        /// <summary>
        /// Guards OnShown so its body, including the raising of the Shown event, runs once.
        /// </summary>
        private bool _bShow;

        /// <summary>
        /// Snapshot string from MontaDadosString, taken at the end of each DesenharTela and after a
        /// save in GravarDadosAsync. When it differs from a fresh MontaDadosString, the screen
        /// holds unsaved edits. That check drives the save in F12 and the discard question in F9.
        /// </summary>
        private string _sGuardaDados;

        private IContainer components;
        /// <summary>
        /// The six ...Line labels are 3D border strips. Their names contain "line", which is how
        /// Visivel recognises and skips them.
        /// </summary>
        internal Label lblMiddleLineTop;

		internal Label lblMiddleLineBottom;

		internal Label lblBottomLine;

		internal Label lblTopLine;

		internal Label lblRightLine;

		internal Label lblLeftLine;

		/// <summary>
		/// Runs ValoresDefault. Visivel ties its visibility and enabled state to Label001, so it is
		/// shown only when rows are shown and works only in edit mode.
		/// </summary>
		internal LinkLabel llblValorPadrao;

        /// <summary>
        /// TextBox006 to TextBox008 and their labels appear only when Visivel gets an iNivel of 6
        /// or more. None of the platform cases fills TextBox007 or TextBox008, but MontaDadosString
        /// still includes them, as empty strings after DesenharTela clears them.
        /// </summary>
        internal TextBox TextBox008;

		internal Label Label008;

		internal TextBox TextBox007;

		internal Label Label007;

		internal TextBox TextBox006;

		internal Label Label006;

		internal TextBox TextBox002;

		internal Label Label002;

		internal TextBox TextBox001;

		internal Label Label001;

		internal TextBox TextBox005;

		internal Label Label005;

        internal TextBox TextBox004;

        internal TextBox TextBox003;

        internal Label Label004;

        internal Label Label003;

        /// <summary>
        /// Bound to _oEcommerce.Ativos. Its display text (Descricao) is parsed as the platform enum
        /// name, and its value (Codigo) is matched against entries when saving or clearing. Enabled
        /// means display mode and disabled means edit mode, and F9, F12 and llbl001 all branch on
        /// it.
        /// </summary>
        internal ComboBox ComboBoxSelecionar;

        /// <summary>
        /// Toggles display to edit, and edit to save and back to display. The F12 key and Enter in
        /// the combo reach the same handler.
        /// </summary>
        internal Button F12Button;

        /// <summary>
        /// Closes the form in display mode. In edit mode it discards changes after asking, when
        /// there are any.
        /// </summary>
        internal Button F9Button;

        /// <summary>
        /// checkBox001 to checkBox005 are retitled per platform, so the flag each maps to
        /// (Cadastrar, Preco, Estoque, Venda, Correio) depends on the case. Their Text is also
        /// matched by the CheckedChanged and Click handlers ("venda", "correios").
        /// </summary>
        private CheckBox checkBox001;

        private CheckBox checkBox002;

        private CheckBox checkBox003;

        private CheckBox checkBox004;

        private CheckBox checkBox005;
        /// <summary>
        /// Edits _oEcommerce.SecondsTimeOut, which is shared by all platforms. It is saved by
        /// DadosConfiguracaoGeral("W") on every save, whatever platform is selected.
        /// </summary>
        internal TextBox textBoxTimeOut;

        internal Label labelTimeOut;
        
        /// <summary>
        /// Its name ends in 001, so every Visivel call hides and disables it. The platform cases
        /// afterwards only set its Enabled flag.
        /// </summary>
        internal LinkLabel llbl001;

        public FormConfigeCommerce()
		{
			// Must run first: every statement below reads controls and the size that
			// InitializeComponent creates.
			this.InitializeComponent();
            // With KeyPreview on, FormConfigeCommerce_KeyDown sees Enter, F9 and F12 before the
            // focused control does. That is how Enter becomes a move to the next field and how the
            // function keys work from any field.
            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Configurar eCommerce";
            // Freezes the initial size (ClientSize 470 x 386 plus the frame) as the smallest
            // allowed, so the form can only grow. The anchors below decide how controls follow
            // that growth.
            this.MinimumSize = new Size(this.Width, this.Height);

            this.ControlBox = true;
            this.ShowInTaskbar = false;

            // Only direct children of the form are visited. Reading c.Handle creates the control's
            // window handle if it does not exist yet. Every check box gets its CheckedChanged and
            // Click handlers here rather than in the designer, so a check box added to the form
            // gets both automatically. The form's own window comes first, as on .NET: Mono gives a control whose
            // handle is read before its form's a window of its own, and never draws it once it has been hidden
            // before the first show (a first platform with no fields hides them all).
            this.CreateHandle();
            foreach (Control c in this.Controls)
            {
                Auxiliares.clsWin32.SendMessage(c.Handle
                                            , 296u
                                            , Auxiliares.clsWin32.MakeParam(2, 1)
                                            , 0);

                // The type tests run in order, so each control is caught by the first type it
                // matches. A LinkLabel is a Label and gets Left here, which the assignments after
                // the loop override. CheckBox derives from ButtonBase, not Button, so it passes
                // the Button test and reaches its own branch.
                if (c is Label)
                {
                    ((Label)c).Anchor = AnchorStyles.Left;
                }

                else
                if (c is TextBox)
                {
                    ((TextBox)c).Anchor = AnchorStyles.Left | AnchorStyles.Right;
                }

                else
                if (c is Button)
                {
                    ((Button)c).Anchor = AnchorStyles.Top | AnchorStyles.Left;
                }

                else
                if (c is ComboBox)
                {
                    ((ComboBox)c).Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
                }

                else
                if (c is CheckBox)
                {
                    ((CheckBox)c).Anchor = AnchorStyles.Left;
                    ((CheckBox)c).CheckedChanged += FormConfigeCommerce_CheckedChanged;
                    ((CheckBox)c).Click += FormConfigeCommerce_Click;
                }

            }

            // These assignments run after the loop so they replace the type-based anchors it set.
            // The link labels stay in the bottom corners, each border strip stretches along its
            // own edge, and the timeout label and box stay at the top right.
            this.llblValorPadrao.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.llbl001.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;

            this.lblTopLine.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            this.lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            this.lblMiddleLineTop.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.lblMiddleLineBottom.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lblBottomLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;

            this.labelTimeOut.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.textBoxTimeOut.Anchor = AnchorStyles.Top | AnchorStyles.Right;

            // With Bottom only and neither Left nor Right, WinForms moves these buttons by half of
            // any width change. They keep their offset from the centre while staying on the bottom
            // edge.
            this.F9Button.Anchor = AnchorStyles.Bottom;
            this.F12Button.Anchor = AnchorStyles.Bottom;
        }

        /// <summary>
        /// Each time the form's window is created, bit 0x200 is ORed into the class style from the
        /// base. All other bits are kept. Because the constructor calls CreateHandle, the bit
        /// already applies to the first window the form gets.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.ClassStyle |= 0x200;
                return cp;
            }
        }

        protected override void OnShown(EventArgs e)
        {
            // Only the first call does anything. base.OnShown sits inside the check, so the Shown
            // event is raised on that first call and not on later ones.
            if (!_bShow)
            {
                _bShow = true;

                // Sends the combo the same message and parameters the constructor sent to each
                // direct child, now that the form is on screen.
                Auxiliares.clsWin32.SendMessage(this.ComboBoxSelecionar.Handle
                                            , 296u
                                            , Auxiliares.clsWin32.MakeParam(2, 1)
                                            , 0);


                base.OnShown(e);
            }
        }

		protected override void WndProc(ref Message m)
		{
			// For message 71 aimed at the form's own window while the form lacks focus, the form
			// activates itself. The message is still passed to base.WndProc afterwards, because
			// this test does not return.
			bool flag = m.Msg == 71 && !base.Focused && m.HWnd == base.Handle;
			if (flag)
			{
				base.Activate();
			}
			// Message 274 with WParam 61472 is consumed here: MostrarDesktop runs and base.WndProc
			// is skipped, so the default handling for that command never happens. Every other
			// message reaches base.WndProc unchanged.
			bool flag2 = m.Msg == 274 && m.WParam.ToInt32() == 61472;
			if (flag2)
			{
				Publicas.objAUX.MostrarDesktop();
			}
			else
			{
				base.WndProc(ref m);
			}
		}

		/// <summary>
		/// Binds Ativos directly as DataSource, so the combo items are the same objects that
		/// GravarDados and LimparDadosCfg change in place. Descricao supplies the text the other
		/// methods parse as the enum name, and Codigo the value they match. Errors are shown with
		/// the method name rather than thrown, so Load still finishes.
		/// </summary>
		private void CarregaCombo()
		{
			try
			{
                this.ComboBoxSelecionar.Items.Clear();
				// Both tests are needed: with Ativos null, the Count check is never reached, and
				// with an empty list the combo stays unbound and no platform is drawn.
				bool flag = this._oEcommerce.Ativos != null && this._oEcommerce.Ativos.Count > 0;
				if (flag)
				{
                    this.ComboBoxSelecionar.DataSource = this._oEcommerce.Ativos;
                    this.ComboBoxSelecionar.DisplayMember = "Descricao";
                    this.ComboBoxSelecionar.ValueMember = "Codigo";

					bool flag2 = this.ComboBoxSelecionar.Items.Count > 0;
					if (flag2)
					{
                        // Makes the first entry current, so the form opens with a platform drawn
                        // in display mode through ComboBoxSelecionar_SelectedIndexChanged.
                        this.ComboBoxSelecionar.SelectedIndex = 0;
                    }
				}
			}
			catch (Exception ex)
			{
                MessageBox.Show("CarregaCombo: \n" + ex.Message);
			}
        }

        private void CarregarContatos()
        {
        }

        /// <summary>
        /// Redraws the form for the selected platform. Each case retitles the numbered labels and
        /// check boxes, asks DadosConfiguracao(platform, "R") for the index of the entry to show,
        /// and copies that entry into the controls. It then calls Visivel with the platform's row
        /// and check-box counts. The method ends by reading the general settings and taking the
        /// snapshot, so every caller gets a fresh baseline for change detection.
        /// </summary>
        private void DesenharTela(Int32 iIndex, bool bExibir)
        {
            string sCodigo;
            string sNome;
            Int32 iIndexCfg;

            sCodigo = "";
            sNome = "";
            iIndexCfg = -1;

            // With no selection (index -1), sNome stays empty and the parse falls back to
            // eNaoInformado, which lands in the default branch that hides every row.
            if (iIndex >= 0)
            {
                // SelectedValue is Codigo because of ValueMember. Text is Descricao, trimmed so
                // that surrounding spaces do not break the enum parse.
                sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();
                sNome = this.ComboBoxSelecionar.Text.Trim();
            }

            // All eight text boxes are cleared first. A field the new platform does not fill is
            // then empty rather than left over from the previous platform, and hidden fields enter
            // the snapshot as empty strings.
            this.TextBox001.Text = "";
            this.TextBox002.Text = "";
            this.TextBox003.Text = "";
            this.TextBox004.Text = "";
            this.TextBox005.Text = "";
            this.TextBox006.Text = "";
            this.TextBox007.Text = "";
            this.TextBox008.Text = "";

            // The trimmed display text must name an enum member for a platform case to run.
            // eNaoInformado is the fallback handed to ParseEnum, and it is handled by the default
            // branch.
            switch (clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(sNome, Publicas.enumeCommerce.eNaoInformado))
            {
                case Auxiliares.Publicas.enumeCommerce.eMagento2:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Código (My ID)";
                        this.Label003.Text = "Código Loja (Store ID)";
                        this.Label004.Text = "Chave (API Key)";
                        this.Label005.Text = "Código Vendedor Padrão";

                        this.checkBox001.Text = "Cadastro";
                        this.checkBox002.Text = "Preço";
                        this.checkBox003.Text = "Estoque";
                        this.checkBox004.Text = "Venda";
                        this.checkBox005.Text = "Correios";

                        // Fields are filled and Visivel is called only when this index is
                        // non-negative. Otherwise the labels get new titles, but the controls keep
                        // the visibility and enabled state of the previous draw.
                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eMagento2, "R");
                        if (iIndexCfg >= 0)
                        {
                            // eMagento2 slot mapping: TextBox003 is LojaNumeroCRF and TextBox004
                            // is Chave. GravarDados and ValoresDefault use the same slots, so all
                            // three must change together.
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                            this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            this.checkBox004.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            this.checkBox005.Checked = this._oEcommerce.Ativos[iIndexCfg].Correio;

                            // Shows rows 1 to 5 and check boxes 1 to 5. Setting
                            // checkBox004.Checked above may already have run CheckedChanged, but
                            // Visivel has just made Label005 visible again. The handler is
                            // therefore called once more, and with Venda false it hides Label005
                            // and TextBox005.
                            this.Visivel(5, bExibir, 5);
                            this.FormConfigeCommerce_CheckedChanged(this.checkBox004, new System.EventArgs());

                            // Visivel has already hidden llbl001. Here only its Enabled flag
                            // follows the mode: on in edit mode, off in display mode.
                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eNuvemShop:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Usuário";
                        this.Label003.Text = "Senha";
                        this.Label004.Text = "Senha (Grant Type)";
                        this.Label005.Text = "Código Vendedor Padrão";
                        this.Label006.Text = "Código Tipo Contato";

                        this.checkBox001.Text = "Venda";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eNuvemShop, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                            this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;
                            this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].ContatoPadrao;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;

                            // eNuvemShop uses six rows and one check box (checkBox001 for Venda).
                            // TextBox003 holds Senha and TextBox004 holds LojaNumeroCRF, an order
                            // different from eMagento2's.
                            this.Visivel(6, bExibir, 1);
                            this.FormConfigeCommerce_CheckedChanged(this.checkBox004, new System.EventArgs());
                            
                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eVtex:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "URL Token";
                        this.Label003.Text = "Grant Type";
                        this.Label004.Text = "Scope";
                        this.Label005.Text = "Client id";
                        this.Label006.Text = "Client Secret";

                        this.checkBox001.Text = "Preço";
                        this.checkBox002.Text = "Estoque";
                        this.checkBox003.Text = "Venda";
                        this.checkBox004.Text = "";
                        this.checkBox005.Text = "";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eVtex, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            // eVtex keeps its grant type in LojaNumeroCRF and its client secret in
                            // Chave. GravarDados and ValoresDefault mirror this mapping.
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].URLToken;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Scope;
                            this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].ClientId;
                            this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;

                            this.Visivel(6, bExibir, 2);

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eEsealshirts:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Client id";
                        this.Label003.Text = "Client Secret";
                        this.Label004.Text = "Código Vendedor Padrão";

                        this.checkBox001.Text = "Preço";
                        this.checkBox002.Text = "Estoque";
                        this.checkBox003.Text = "Venda";
                        this.checkBox004.Text = "";
                        this.checkBox005.Text = "";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eEsealshirts, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            // eEsealshirts stores the client secret in Chave, and the vendor code
                            // in row 4.
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].ClientId;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;

                            // Four rows and three check boxes. The vendor code sits in TextBox004,
                            // the slot FormConfigeCommerce_KeyDown validates for this platform.
                            this.Visivel(4, bExibir, 3);

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eTray:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Usuário";
                        this.Label003.Text = "Senha";

                        this.checkBox001.Text = "Cadastro";
                        this.checkBox002.Text = "Preço";
                        this.checkBox003.Text = "Estoque";

                        // The eTray, eInfinite and eBlockShop cases do not touch llbl001. Visivel
                        // still hides it, and its Enabled flag keeps the value from whichever draw
                        // last set it.
                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eTray, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;

                            // The last argument is the number of check boxes Visivel shows. With
                            // 0, none of them is visible, whatever titles and values they were
                            // given above.
                            this.Visivel(3, bExibir, 0);
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eInfinite:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Usuário";
                        this.Label003.Text = "Senha";

                        this.checkBox001.Text = "Preço";
                        this.checkBox002.Text = "Estoque";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eInfinite, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;

                            // Three rows. The last argument of 2 shows checkBox001 (Preço) and
                            // checkBox002 (Estoque) only.
                            this.Visivel(3, bExibir, 2);
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eWoocommerce:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Token";
                        this.Label003.Text = "Código Vendedor Padrão";
                        this.Label004.Text = "Código Tipo Contato";

                        this.checkBox001.Text = "Venda";
                        this.checkBox002.Text = "";
                        this.checkBox003.Text = "";
                        this.checkBox004.Text = "";
                        this.checkBox005.Text = "";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eWoocommerce, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            // eWoocommerce puts Token in TextBox002, the vendor in TextBox003 and
                            // the contact in TextBox004. FormConfigeCommerce_KeyDown validates
                            // exactly those last two slots for this platform.
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Token;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].ContatoPadrao;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;

                            this.Visivel(4, bExibir, 1);

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eYapay:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "API-Key (TOKEN)";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eYapay, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Token;

                            // Two rows and no check boxes: only URL and Token are shown and
                            // edited.
                            this.Visivel(2, bExibir, 0);

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Nome da Conta";
                        this.Label003.Text = "Chave";
                        this.Label004.Text = "Token";
                        this.Label005.Text = "BrandId (Marca)";
                        this.Label006.Text = "Código Vendedor Padrão";

                        this.checkBox001.Text = "Cadastro";
                        this.checkBox002.Text = "Preço";
                        this.checkBox003.Text = "Estoque";
                        this.checkBox004.Text = "Venda";
                        this.checkBox005.Text = "Correios";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eLinxAtatacado, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                            this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Token;
                            // Same layout as eMagento2 but with one more row, so the vendor code
                            // moves to TextBox006. That is the row the Venda check box shows or
                            // hides.
                            this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].BrandId_Marca;
                            this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            this.checkBox004.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            this.checkBox005.Checked = this._oEcommerce.Ativos[iIndexCfg].Correio;

                            // Shows six rows and five check boxes. The following CheckedChanged
                            // call then hides the vendor row when Venda is off.
                            this.Visivel(6, bExibir, 5);
                            this.FormConfigeCommerce_CheckedChanged(this.checkBox004, new System.EventArgs());

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eShopFacil:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Usuário";
                        this.Label003.Text = "Senha";

                        // The single check box is titled "Envio" but reads and writes the
                        // Cadastrar flag, here and in GravarDados and ValoresDefault.
                        this.checkBox001.Text = "Envio";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eShopFacil, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;

                            this.Visivel(3, bExibir, 1);
                            this.FormConfigeCommerce_CheckedChanged(this.checkBox004, new System.EventArgs());

                            this.llbl001.Visible = false;
                            this.llbl001.Enabled = !bExibir;
                        }
                    }
                    break;
                case Auxiliares.Publicas.enumeCommerce.eBlockShop:
                    {
                        this.Label001.Text = "URL";
                        this.Label002.Text = "Usuário";
                        this.Label003.Text = "Senha";

                        this.checkBox001.Text = "Cadastro";
                        this.checkBox002.Text = "Preço";
                        this.checkBox003.Text = "Estoque";

                        iIndexCfg = this._oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eBlockShop, "R");
                        if (iIndexCfg >= 0)
                        {
                            this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                            this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                            this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                            this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                            this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                            this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;

                            // Three rows and three check boxes: Cadastro, Preço and Estoque.
                            this.Visivel(3, bExibir, 3);
                        }
                    }
                    break;
                default:
                    {
                        // Visivel(0, true, 0) hides every numbered label, text box and check box
                        // and leaves the combo enabled. Only the selector and the disabled timeout
                        // pair remain on screen.
                        this.Visivel(0, true, 0);
                    }
                    break;
            }

            // Read after the platform branch, so the timeout shown always comes from the general
            // settings rather than from the platform entry.
            this._oEcommerce.DadosConfiguracaoGeral("R");
            this.textBoxTimeOut.Text = this._oEcommerce.SecondsTimeOut.ToString();

            // Taken last, after every control holds its value, so the snapshot matches the screen
            // exactly. A snapshot taken earlier would make an untouched screen look edited.
            this._sGuardaDados = this.MontaDadosString();
        }

        private void Executar_llbl001()
        {
            string sCodigo;
            Publicas.enumeCommerce eCommerce;

            sCodigo = "";
            sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();
            eCommerce = clsEnum.ToEnumFromString<Auxiliares.Publicas.enumeCommerce>(this.ComboBoxSelecionar.Text.Trim());
        }

        /// <summary>
        /// Copies the visible fields into each Ativos entry whose Codigo equals the selected value.
        /// It then writes that platform with DadosConfiguracao(platform, "W") and the shared
        /// timeout with DadosConfiguracaoGeral("W"), both on the thread pool so the UI thread keeps
        /// pumping messages. The slot mapping in each case must mirror DesenharTela, or values
        /// would land in the wrong properties. Errors are rethrown with a "GravarDados:" prefix,
        /// and the callers show them.
        /// </summary>
        private async Task GravarDados()
        {
            string sCodigo;
            Auxiliares.clsMensagem oMSG = null;

            try
            {
                // The progress message is shown before anything changes. The finally block
                // releases it and awaits its task, so it closes even when a step throws.
                oMSG = new Auxiliares.clsMensagem();
                oMSG.Mensagem("Gravando Dados !", 0, null);

                sCodigo = "";
                // Captured by the ForEach delegates below. Every entry whose Codigo equals this
                // string is updated, so duplicate codes are all updated and an unmatched code
                // updates none.
                sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();

                switch (clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(this.ComboBoxSelecionar.Text.Trim(), Publicas.enumeCommerce.eNaoInformado))
                {
                    case Auxiliares.Publicas.enumeCommerce.eMagento2:
                        {
                            // ForEach edits the matching entries in place. Because the combo is
                            // bound to the same list, nothing needs to be copied back.
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    // Slots mirror DesenharTela for eMagento2. The five check
                                    // boxes map to Cadastrar, Preco, Estoque, Venda and Correio,
                                    // in that order.
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Usuario = this.TextBox002.Text.Trim();
                                    p.LojaNumeroCRF = this.TextBox003.Text.Trim();
                                    p.Chave = this.TextBox004.Text.Trim();
                                    p.VendedorPadrao = this.TextBox005.Text.Trim();

                                    p.Cadastrar = this.checkBox001.Checked;
                                    p.Preco = this.checkBox002.Checked;
                                    p.Estoque = this.checkBox003.Checked;
                                    p.Venda = this.checkBox004.Checked;
                                    p.Correio = this.checkBox005.Checked;
                                }
                            });

                            // Only the storage write runs off the UI thread. The control reads
                            // above happen first, on the UI thread, because WinForms controls must
                            // only be touched from the thread that created them.
                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eMagento2, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eNuvemShop:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Usuario = this.TextBox002.Text.Trim();
                                    // In the eNuvemShop order, TextBox003 goes to Senha and
                                    // TextBox004 to LojaNumeroCRF.
                                    p.Senha = this.TextBox003.Text.Trim();
                                    p.LojaNumeroCRF = this.TextBox004.Text.Trim();
                                    p.VendedorPadrao = this.TextBox005.Text.Trim();
                                    p.ContatoPadrao = this.TextBox006.Text.Trim();

                                    p.Venda = this.checkBox001.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eNuvemShop, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eVtex:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    // Rows 2 to 6 hold the token URL, the grant type
                                    // (LojaNumeroCRF), the scope, the client id and the client
                                    // secret (Chave).
                                    p.URLToken = this.TextBox002.Text.Trim();
                                    p.LojaNumeroCRF = this.TextBox003.Text.Trim();
                                    p.Scope = this.TextBox004.Text.Trim();
                                    p.ClientId = this.TextBox005.Text.Trim();
                                    p.Chave = this.TextBox006.Text.Trim();

                                    p.Preco = this.checkBox001.Checked;
                                    p.Estoque = this.checkBox002.Checked;
                                    p.Venda = this.checkBox003.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eVtex, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eEsealshirts:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.ClientId = this.TextBox002.Text.Trim();
                                    p.Chave = this.TextBox003.Text.Trim();
                                    p.VendedorPadrao = this.TextBox004.Text.Trim();

                                    p.Preco = this.checkBox001.Checked;
                                    p.Estoque = this.checkBox002.Checked;
                                    p.Venda = this.checkBox003.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eEsealshirts, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eTray:
                        {
                            // eTray and eInfinite update one property per pass over the list. The
                            // result equals a single pass that makes all the assignments.
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Usuario = this.TextBox002.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Senha = this.TextBox003.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Cadastrar = this.checkBox001.Checked;
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Preco = this.checkBox002.Checked;
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Estoque = this.checkBox003.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eTray, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eInfinite:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Usuario = this.TextBox002.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Senha = this.TextBox003.Text.Trim();
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Preco = this.checkBox001.Checked;
                                }
                            });

                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.Estoque = this.checkBox002.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eInfinite, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eWoocommerce:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Token = this.TextBox002.Text.Trim();
                                    p.VendedorPadrao = this.TextBox003.Text.Trim();
                                    p.ContatoPadrao = this.TextBox004.Text.Trim();

                                    p.Venda = this.checkBox001.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eWoocommerce, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eYapay:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    // Only URL and Token are written; the entry's other properties
                                    // keep their values.
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Token = this.TextBox002.Text.Trim();
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eYapay, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Usuario = this.TextBox002.Text.Trim();
                                    p.Chave = this.TextBox003.Text.Trim();
                                    p.Token = this.TextBox004.Text.Trim();
                                    p.BrandId_Marca = this.TextBox005.Text.Trim();
                                    p.VendedorPadrao = this.TextBox006.Text.Trim();

                                    p.Cadastrar = this.checkBox001.Checked;
                                    p.Preco = this.checkBox002.Checked;
                                    p.Estoque = this.checkBox003.Checked;
                                    p.Venda = this.checkBox004.Checked;
                                    p.Correio = this.checkBox005.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eLinxAtatacado, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eShopFacil:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Usuario = this.TextBox002.Text.Trim();
                                    p.Senha = this.TextBox003.Text.Trim();

                                    // The "Envio" box is stored in Cadastrar, matching
                                    // DesenharTela.
                                    p.Cadastrar = this.checkBox001.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eShopFacil, "W");
                            });
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eBlockShop:
                        {
                            this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                            {
                                if (p.Codigo == sCodigo)
                                {
                                    p.URL = this.TextBox001.Text.Trim();
                                    p.Usuario = this.TextBox002.Text.Trim();
                                    p.Senha = this.TextBox003.Text.Trim();

                                    p.Cadastrar = this.checkBox001.Checked;
                                    p.Preco = this.checkBox002.Checked;
                                    p.Estoque = this.checkBox003.Checked;
                                }
                            });

                            await Task.Run((Action)delegate
                            {
                                _oEcommerce.DadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eBlockShop, "W");
                            });
                        }
                        break;

                    default:
                        {
                            // An unrecognised platform writes no entry. The short pause still runs
                            // on the pool, and the timeout below is saved as for any platform.
                            await Task.Run((Action)delegate
                            {
                                System.Threading.Thread.Sleep(100);
                            });
                        }
                        break;
                }

                // TryParse writes straight into SecondsTimeOut, which an out argument requires to
                // be a field rather than a property. On failure it stores 0: "45 " trims to "45"
                // and gives 45, while "abc" or an empty box gives 0.
                int.TryParse(textBoxTimeOut.Text.Trim(), out this._oEcommerce.SecondsTimeOut);

                await Task.Run((Action)delegate
                {
                    _oEcommerce.DadosConfiguracaoGeral("W");
                });
            }
            catch (Exception ex)
            {
                // Replaces the exception with a new one that carries only its message, prefixed
                // with the method name. GravarDadosAsync and F12Button_Click show that text.
                throw new Exception("GravarDados: \n" + ex.Message);
            }
            finally
            {
                // oMSG is null only if its constructor threw. Otherwise the window is released and
                // its task awaited before GravarDados completes.
                if (oMSG != null)
                {
                    oMSG.ReleaseWindow();
                    await oMSG.oMensagemTask;
                }
            }

        }

        /// <summary>
        /// Saves only when the snapshot differs from the screen, and refreshes the snapshot only
        /// after the save completes. A caller that awaits it goes on once the write has finished.
        /// An exception is not seen by the caller's try/catch; it is shown here in a message box.
        /// </summary>
        private async Task GravarDadosAsync()
        {
            try
            {
                if (_sGuardaDados != MontaDadosString())
                {
                    await this.GravarDados();
                    // Rebuilt from the screen rather than reused, so a later F12 finds no
                    // difference and does not write the same data again.
                    _sGuardaDados = MontaDadosString();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this
                                    , "GravarDadosAsync: \n" + ex.Message
                                    , "Erro"
                                    , MessageBoxButtons.OK
                                    , MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Resets, in memory only, every entry whose Codigo equals the selected value: strings
        /// become empty, flags false, and the correio and transportador objects null. The FindIndex
        /// call only gates the pass, and ForEach repeats the match. Nothing is written to storage
        /// here. F9Button_Click redraws right after, filling the controls from the entry
        /// DadosConfiguracao(platform, "R") points to.
        /// </summary>
        private void LimparDadosCfg()
        {
            string sCodigo = "";

            sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();

            if (this._oEcommerce.Ativos.FindIndex(delegate (eCommerce.eCommerceAtivos p) { return p.Codigo == sCodigo; }) > -1)
            {
                this._oEcommerce.Ativos.ForEach(delegate (eCommerce.eCommerceAtivos p)
                {
                    if (p.Codigo == sCodigo)
                    {
                        p.URL = "";
                        p.Chave = "";
                        p.Senha = "";
                        p.Cadastrar = false;
                        p.Token = "";
                        p.Usuario = "";
                        p.BrandId_Marca = "";
                        p.VendedorPadrao = "";
                        p.ContatoPadrao = "";
                        p.ProprietarioCNPJCPF = "";
                        p.ProprietarioEMail = "";
                        p.LojaFarmaceutico = "";
                        p.LojaNumeroCRF = "";
                        p.LojaResponsavelNome = "";
                        p.LojaResponsavelCPF = "";
                        p.Cadastrar = false;
                        p.Venda = false;
                        p.Estoque = false;
                        p.Preco = false;
                        p.Rastreio = false;
                        p.Correio = false;
                        p.oDadosCorreio = null;
                        p.oDadosTransportador = null;
                    }
                });
            }
        }

        /// <summary>
        /// Joins the timeout, all eight text boxes and all five check-box states, each trimmed and
        /// followed by a tab, in a fixed order. Visibility plays no part, so hidden fields count
        /// too. For example, timeout 30, TextBox001 "a" and only checkBox001 ticked gives
        /// "30\ta\t\t\t\t\t\t\t\tTrue\tFalse\tFalse\tFalse\tFalse\t". Because values are trimmed,
        /// adding only spaces to a field is not seen as a change.
        /// </summary>
        private string MontaDadosString()
        {
            string sRetorno = "";

            sRetorno = this.textBoxTimeOut.Text.Trim() + "\t"
                            + this.TextBox001.Text.Trim() + "\t"
                            + this.TextBox002.Text.Trim() + "\t"
                            + this.TextBox003.Text.Trim() + "\t"
                            + this.TextBox004.Text.Trim() + "\t"
                            + this.TextBox005.Text.Trim() + "\t"
                            + this.TextBox006.Text.Trim() + "\t"
                            + this.TextBox007.Text.Trim() + "\t"
                            + this.TextBox008.Text.Trim() + "\t"
                            + this.checkBox001.Checked.ToString().Trim() + "\t"
                            + this.checkBox002.Checked.ToString().Trim() + "\t"
                            + this.checkBox003.Checked.ToString().Trim() + "\t"
                            + this.checkBox004.Checked.ToString().Trim() + "\t"
                            + this.checkBox005.Checked.ToString().Trim() + "\t";

            return sRetorno;
        }

        /// <summary>
        /// Fills the controls for the selected platform from the entry at the index
        /// DefaultDadosConfiguracao returns, using the same slots as DesenharTela, then rereads the
        /// timeout. It neither calls Visivel nor refreshes _sGuardaDados. The screen therefore
        /// keeps its mode, and the new values count as unsaved: F12 saves them and F9 asks before
        /// discarding them. A negative index leaves the platform fields unchanged.
        /// </summary>
        private void ValoresDefault()
        {
            int iIndexCfg = -1;

            try
            {
                // With nothing selected, SelectedValue is null and ToString throws. Control goes
                // to the message box before any field is touched.
                this.ComboBoxSelecionar.SelectedValue.ToString();

                switch (clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(this.ComboBoxSelecionar.Text.Trim(), Publicas.enumeCommerce.eNaoInformado))
                {
                    case Auxiliares.Publicas.enumeCommerce.eMagento2:
                        {
                            // The three mappings for each platform (draw, save, defaults) must
                            // stay aligned for a default value to survive a save.
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eMagento2);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                                this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                                this.checkBox004.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                                this.checkBox005.Checked = this._oEcommerce.Ativos[iIndexCfg].Correio;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eNuvemShop:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eNuvemShop);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                                this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;
                                this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].ContatoPadrao;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eVtex:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eVtex);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].URLToken;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].LojaNumeroCRF;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Scope;
                                this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].ClientId;
                                this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eEsealshirts:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eEsealshirts);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].ClientId;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eTray:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eTray);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eInfinite:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eInfinite);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eWoocommerce:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eWoocommerce);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Token;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].ContatoPadrao;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eYapay:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eYapay);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Token;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eLinxAtatacado);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Chave;
                                this.TextBox004.Text = this._oEcommerce.Ativos[iIndexCfg].Token;
                                this.TextBox005.Text = this._oEcommerce.Ativos[iIndexCfg].BrandId_Marca;
                                this.TextBox006.Text = this._oEcommerce.Ativos[iIndexCfg].VendedorPadrao;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                                this.checkBox004.Checked = this._oEcommerce.Ativos[iIndexCfg].Venda;
                                this.checkBox005.Checked = this._oEcommerce.Ativos[iIndexCfg].Correio;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eShopFacil:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eShopFacil);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                            }
                        }
                        break;
                    case Auxiliares.Publicas.enumeCommerce.eBlockShop:
                        {
                            iIndexCfg = this._oEcommerce.DefaultDadosConfiguracao(Auxiliares.Publicas.enumeCommerce.eBlockShop);
                            if (iIndexCfg >= 0)
                            {
                                this.TextBox001.Text = this._oEcommerce.Ativos[iIndexCfg].URL;
                                this.TextBox002.Text = this._oEcommerce.Ativos[iIndexCfg].Usuario;
                                this.TextBox003.Text = this._oEcommerce.Ativos[iIndexCfg].Senha;

                                this.checkBox001.Checked = this._oEcommerce.Ativos[iIndexCfg].Cadastrar;
                                this.checkBox002.Checked = this._oEcommerce.Ativos[iIndexCfg].Preco;
                                this.checkBox003.Checked = this._oEcommerce.Ativos[iIndexCfg].Estoque;
                            }
                        }
                        break;
                }

                // The timeout is also reset through DadosConfiguracaoGeral("R"), so Valor Padrão
                // undoes a typed but unsaved timeout as well.
                this._oEcommerce.DadosConfiguracaoGeral("R");
                this.textBoxTimeOut.Text = this._oEcommerce.SecondsTimeOut.ToString();

            }
            catch (Exception ex)
            {
                MessageBox.Show("ValoresDefault: " + ex.Message);
            }
        }

        /// <summary>
        /// Shows and enables numbered controls by parsing each direct child's Name. The type prefix
        /// is removed after lowercasing and the rest is parsed, so "Label003" becomes 3 and is
        /// visible when 3 &lt;= iNivel. Numbered labels and text boxes get Enabled = !bExibir,
        /// while names that do not parse give 0 and take the else branch. The switch compares exact
        /// type names, so a LinkLabel never enters the Label case.
        /// </summary>
        private void Visivel(int iNivel
                            , bool bExibir
                            , int iCheckBox)
        {
            int iNro = -1;
            string sTag;

            foreach (Control c in this.Controls)
            {
                sTag = c.GetType().ToString();

                switch (c.GetType().ToString())
                {
                    case "System.Windows.Forms.LinkLabel":
                        {
                            iNro = -1;

                            // Every LinkLabel whose name ends in a positive number (here llbl001)
                            // is hidden and disabled on every call. llblValorPadrao parses to 0
                            // and is handled after the loops.
                            int.TryParse(((LinkLabel)c).Name.ToLower().Replace("llbl", ""), out iNro);
                            if (iNro > 0)
                            {
                                ((LinkLabel)c).Visible = false;
                                ((LinkLabel)c).Enabled = false;
                            }
                        }
                        break;

                    case "System.Windows.Forms.Label":
                        {
                            iNro = -1;
                            if (((Label)c).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) == (-1))
                            {
                                // Example with Visivel(4, false, …): Label003 gives 3 and is
                                // visible and enabled, while Label006 gives 6, which is above 4,
                                // so it is hidden. labelTimeOut leaves "timeout", which does not
                                // parse, so it takes the else branch and is made visible again
                                // after the loops.
                                int.TryParse(((Label)c).Name.ToLower().Replace("label", ""), out iNro);
                                if (iNro > 0)
                                {
                                    ((Label)c).Visible = (iNivel >= 1 && iNro <= iNivel ? true : false);
                                    ((Label)c).Enabled = !bExibir;
                                }

                                else
                                    ((Label)c).Visible = (iNivel > 1 ? true : false);
                            }
                        }
                        break;

                    case "System.Windows.Forms.TextBox":
                        {
                            iNro = -1;
                            // Text boxes follow the same rule as labels, so row N's label and box
                            // always share visibility and enabled state. textBoxTimeOut parses to
                            // 0 and is corrected after the loops.
                            int.TryParse(((TextBox)c).Name.ToLower().Replace("textbox", ""), out iNro);
                            if (iNro > 0)
                            {
                                ((TextBox)c).Visible = (iNivel >= 1 && iNro <= iNivel ? true : false);
                                ((TextBox)c).Enabled = !bExibir;
                            }

                            else
                                ((TextBox)c).Visible = (iNivel > 1 ? true : false);
                        }
                        break;

                    case "System.Windows.Forms.ComboBox":
                        {
                            // In edit mode, the combo is locked whenever at least one row is shown
                            // (iNivel > 0), and F9 and F12 read that lock as the mode. In display
                            // mode, the combo is always enabled.
                            if (!bExibir)
                                ((ComboBox)c).Enabled = (iNivel <= 0 ? true : false);

                            else
                                ((ComboBox)c).Enabled = true;

                        }
                        break;

                }
            }

            // Check boxes are handled in a second pass with their own count. Every caller passes 0
            // or more, so this pass always runs, and 0 hides them all.
            if (iCheckBox >= 0)
            {
                foreach (Control c in this.Controls)
                {
                    sTag = c.GetType().ToString();

                    switch (c.GetType().ToString())
                    {
                        case "System.Windows.Forms.CheckBox":
                            {
                                iNro = -1;
                                // Example with Visivel(6, false, 1): checkBox001 is shown and
                                // enabled, and checkBox002 to checkBox005 are hidden.
                                int.TryParse(((CheckBox)c).Name.ToLower().Replace("checkbox", ""), out iNro);
                                if (iNro > 0)
                                {
                                    ((CheckBox)c).Visible = (iCheckBox >= 1 && iNro <= iCheckBox ? true : false);
                                    ((CheckBox)c).Enabled = !bExibir;
                                }

                                else
                                    ((CheckBox)c).Visible = (iCheckBox > 1 ? true : false);
                            }
                            break;
                    }
                }
            }

            // Runs after both passes. The timeout pair is always visible and takes Label001's
            // enabled state, so it is editable only in edit mode. The Valor Padrão link follows
            // Label001 too: it hides when no rows are shown and works only in edit mode.
            this.labelTimeOut.Enabled = this.Label001.Enabled;
            this.labelTimeOut.Visible = true;
            this.textBoxTimeOut.Enabled = this.labelTimeOut.Enabled;
            this.textBoxTimeOut.Visible = this.labelTimeOut.Visible;

            this.llblValorPadrao.Visible = this.Label001.Visible;
            this.llblValorPadrao.Enabled = this.Label001.Enabled;
        }

        /// <summary>
        /// Enter with no modifier in the selector acts as F12. FormConfigeCommerce_KeyDown runs
        /// first because of KeyPreview, but it leaves Enter unhandled when the combo is the active
        /// control, so the key arrives here.
        /// </summary>
        private void ComboBoxSelecionar_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Modifiers == Keys.None)
            {
                switch (e.KeyCode)
                {
                    case Keys.Return:
                        this.F12Button_Click(sender, e);
                        break;
                }
            }
        }

        private void ComboBoxSelecionar_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Every selection change redraws in display mode, which also drops any unsaved edits
            // from the screen. F9 and F12 call this directly to return to display mode.
            DesenharTela(this.ComboBoxSelecionar.SelectedIndex, true);
        }

        /// <summary>
        /// Both buttons are disabled at the start, so a second press is ignored while this runs. In
        /// display mode it marks the close as allowed and closes, unless sender is null. That is
        /// how FormConfigeCommerce_FormClosing calls it during a close already in progress.
        /// </summary>
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.F9Button.Enabled)
                {
                    this.F9Button.Enabled = false;
                    this.F12Button.Enabled = false;

                    if (this.ComboBoxSelecionar.Enabled)
                    {
                        this._bClose = true;

                        // Skipped when sender is null: the caller is FormClosing, which lets its
                        // own close continue once _bClose is true.
                        if (sender != null)
                            this.Close();
                    }
                    else
                    {
                        DialogResult dlgResp = DialogResult.Yes;

                        // Asks only when the screen differs from the snapshot, and otherwise
                        // dlgResp stays Yes. The question's default button is No, so pressing
                        // Enter keeps the edits.
                        if (_sGuardaDados != MontaDadosString())
                        {
                            dlgResp = MessageBox.Show(this
                                                                , "Os Dados Alterados Serão Ignorados !\nConfirma ?"
                                                                , "Atenção"
                                                                , MessageBoxButtons.YesNo
                                                                , MessageBoxIcon.Question
                                                                , MessageBoxDefaultButton.Button2);
                        }
                        
                        // Re-enabled before the answer is checked. A No leaves the form in edit
                        // mode, with working buttons and the edits still on screen.
                        this.F9Button.Enabled = true;
                        this.F12Button.Enabled = true;
                        if (dlgResp == DialogResult.Yes)
                        {
                            // Yes clears the entry in memory and redraws in display mode, which
                            // refills the controls and takes a new snapshot.
                            LimparDadosCfg();

                            ComboBoxSelecionar_SelectedIndexChanged(sender, null);
                            this.ComboBoxSelecionar.Focus();
                            this.ComboBoxSelecionar.Select();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this
                                    , ex.Message
                                    , "Erro F9Button_Click"
                                    , MessageBoxButtons.OK
                                    , MessageBoxIcon.Error);
                this.F9Button.Enabled = true;
                this.F12Button.Enabled = true;
            }
        }

        /// <summary>
        /// An async void event handler. The finally block runs only after an awaited save
        /// completes, so both buttons stay disabled for the whole save and a repeated press or F12
        /// key is ignored. With the combo enabled it enters edit mode, and with it disabled it
        /// saves when needed and returns to display mode.
        /// </summary>
        private async void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (this.F12Button.Enabled)
                {
                    this.F9Button.Enabled = false;
                    this.F12Button.Enabled = false;

                    // An empty text means nothing is bound or selected, and the handler does
                    // nothing.
                    if (this.ComboBoxSelecionar.Text.Trim() != "")
                    {
                        if (!this.ComboBoxSelecionar.Enabled)
                        {
                            // The save is awaited, so the redraw below runs only after the write
                            // has finished. The snapshot check matches GravarDadosAsync.
                            if (_sGuardaDados != MontaDadosString())
                            {
                                // GravarDados does not refresh _sGuardaDados itself. The redraw
                                // below does, because DesenharTela ends by taking a new snapshot.
                                await this.GravarDados();
                            }

                            ComboBoxSelecionar_SelectedIndexChanged(sender, null);
                            this.ComboBoxSelecionar.Focus();
                            this.ComboBoxSelecionar.Select();
                        }
                        else
                        {
                            // Entering edit mode rereads the entry through DesenharTela, so the
                            // edit starts from the stored values with a fresh snapshot.
                            DesenharTela(this.ComboBoxSelecionar.SelectedIndex, false);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this
                                   , ex.Message
                                   , "Erro F12Button_Click"
                                   , MessageBoxButtons.OK
                                   , MessageBoxIcon.Error);
            }
            finally
            {
                this.F9Button.Enabled = true;
                this.F12Button.Enabled = true;
            }
        }

        private void FormConfigeCommerce_Activated(object sender, EventArgs e)
        {
            if (!_bActivated)
            {
                _bActivated = true;
            }
        }

        /// <summary>
        /// Only eMagento2 and eLinxAtatacado react. When the box whose title contains "venda"
        /// changes, the vendor row (Label005/TextBox005 or Label006/TextBox006) is visible only
        /// while that box is ticked, and the text box is limited to 5 characters. The match uses
        /// the box's current Text, so the per-platform titles decide which box drives it. Other
        /// senders and platforms change nothing.
        /// </summary>
        private void FormConfigeCommerce_CheckedChanged(object sender, EventArgs e)
        {
            int iSel;
            string sCodigo = "";
            string sNome = "";

            iSel = this.ComboBoxSelecionar.SelectedIndex;

            // With no selection, the name stays empty and no platform branch is taken.
            if (iSel >= 0)
            {
                sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();
                sNome = this.ComboBoxSelecionar.Text.Trim();
            }

            switch (clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(sNome, Publicas.enumeCommerce.eNaoInformado))
            {
                case Auxiliares.Publicas.enumeCommerce.eMagento2:
                    {
                        if (sender is CheckBox)
                        {
                            if (((CheckBox)sender).Text.ToLower().IndexOf("venda") > (-1))
                            {
                                this.Label005.Visible = ((CheckBox)sender).Checked;
                                this.TextBox005.Visible = this.Label005.Visible;
                                // MaxLength limits typing only; a longer value assigned to Text by
                                // DesenharTela is not cut.
                                this.TextBox005.MaxLength = 5;
                            }
                        }
                    }
                    break;

                case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                    {
                        if (sender is CheckBox)
                        {
                            if (((CheckBox)sender).Text.ToLower().IndexOf("venda") > (-1))
                            {
                                this.Label006.Visible = ((CheckBox)sender).Checked;
                                this.TextBox006.Visible = this.Label006.Visible;
                                this.TextBox006.MaxLength = 5;
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// A CheckBox flips Checked before raising Click, so Checked true here means the user has
        /// just ticked it. For eMagento2 and eLinxAtatacado, ticking the box titled with "correios"
        /// first saves pending edits, then opens FormConfigCorreios modally. The dialog gets the
        /// same _oEcommerce and the platform enum. Unticking does nothing here.
        /// </summary>
        private async void FormConfigeCommerce_Click(object sender, EventArgs e)
        {
            int iSel;
            string sCodigo = "";
            string sNome = "";

            iSel = this.ComboBoxSelecionar.SelectedIndex;

            if (iSel >= 0)
            {
                sCodigo = this.ComboBoxSelecionar.SelectedValue.ToString();
                sNome = this.ComboBoxSelecionar.Text.Trim();
            }

            switch (clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(sNome, Publicas.enumeCommerce.eNaoInformado))
            {
                case Auxiliares.Publicas.enumeCommerce.eMagento2:
                case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                    {
                        if (sender is CheckBox)
                        {
                            // The lowercased title is matched, so "Correios" (checkBox005 for both
                            // platforms) is the box that opens the dialog.
                            if (((CheckBox)sender).Text.ToLower().IndexOf("correios") > (-1))
                            {
                                if (((CheckBox)sender).Checked == true)
                                {
                                    try
                                    {
                                        // The save is awaited, so the dialog opens only after the
                                        // write has finished.
                                        await GravarDadosAsync();

                                        // Created only after the save finishes, so the dialog
                                        // works on entries that already hold the screen's values.
                                        FormConfigCorreios oFormCorreios = new FormConfigCorreios();

                                        oFormCorreios._oEcommerce = this._oEcommerce;
                                        // The platform is parsed again from sNome, the trimmed
                                        // combo text captured before the await.
                                        oFormCorreios._sCodEcomm = clsPublicas.ParseEnum<Auxiliares.Publicas.enumeCommerce>(sNome, Publicas.enumeCommerce.eNaoInformado);
                                        oFormCorreios.ShowDialog(this);
                                    }
                                    catch (Exception ex)
                                    {
                                        MessageBox.Show(this
                                                            , "FormConfigeCommerce_Click: \n" + ex.Message
                                                            , "Erro"
                                                            , MessageBoxButtons.OK
                                                            , MessageBoxIcon.Error);
                                    }
                                }
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Any close not preceded by F9 in display mode goes through F9Button_Click with a null
        /// sender. In display mode, that sets _bClose and the close proceeds. In edit mode, it runs
        /// the discard path, _bClose stays false and the close is cancelled. While a save has the
        /// buttons disabled, F9Button_Click does nothing, so the close is cancelled too.
        /// </summary>
        private void FormConfigeCommerce_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!_bClose)
            {
                this.F9Button_Click(null,new System.EventArgs());
                e.Cancel = !_bClose;
            }
        }

        /// <summary>
        /// Only unmodified keys are handled. Enter validates the vendor or contact field of some
        /// platforms and then moves focus to the next tab stop, as Tab would. A failed check keeps
        /// focus where it is.
        /// </summary>
        private void FormConfigeCommerce_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Modifiers == Keys.None)
            {
                string sNome = "";

                switch (e.KeyCode)
                {
                    case Keys.Return:
                        {
                            Control oCtrl = null;
                            bool bProcessar;

                            // The focused control decides which field, if any, is validated.
                            oCtrl = this.ActiveControl;
                            bProcessar = true;

                            sNome = "";
                            sNome = Convert.ToString(this.ComboBoxSelecionar.SelectedValue);
                            sNome = this.ComboBoxSelecionar.Text.Trim();

                            switch (clsEnum.ToEnumFromString<Auxiliares.Publicas.enumeCommerce>(sNome))
                            {
                                case Auxiliares.Publicas.enumeCommerce.eMagento2:
                                case Auxiliares.Publicas.enumeCommerce.eNuvemShop:
                                    {
                                        if (oCtrl is TextBox)
                                        {
                                            try
                                            {
                                                // Compares names rather than references; names are
                                                // unique on this form, so this picks TextBox005.
                                                // SuppressKeyPress is set before validation, so the
                                                // Enter never reaches the text box, whether the
                                                // check passes or fails.
                                                if (((TextBox)oCtrl).Name == this.TextBox005.Name)
                                                {
                                                    e.SuppressKeyPress = true;
                                                    e.Handled = true;

                                                    // A false result keeps focus on the field and shows
                                                    // the message. An exception from the check is caught
                                                    // below and also keeps focus.
                                                    if (!clsPublicas.Vendedor(this.TextBox005.Text.Trim()))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Usuário não Localizado e/ou sem Acesso de Vendedor"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);
                                                    }
                                                }
                                                else if (ReferenceEquals(oCtrl, this.TextBox006))
                                                {
                                                    e.SuppressKeyPress = true;
                                                    e.Handled = true;

                                                    // Only eNuvemShop checks the contact in TextBox006;
                                                    // for eMagento2 the key is consumed and focus moves
                                                    // on. A failed check throws, and the catch turns
                                                    // that into a plain message box.
                                                    if (clsEnum.ToEnumFromString<Auxiliares.Publicas.enumeCommerce>(sNome) == Auxiliares.Publicas.enumeCommerce.eNuvemShop)
                                                    {
                                                        if (!clsPublicas.ContatoPadrao(((TextBox)oCtrl).Text))
                                                            throw new Exception("Contato Padrão não Localizado !");
                                                    }
                                                }
                                            }
                                            catch (Exception exc)
                                            {
                                                bProcessar = false;
                                                MessageBox.Show(exc.Message);
                                            }
                                        }
                                    }
                                    break;

                                case Auxiliares.Publicas.enumeCommerce.eEsealshirts:
                                    {
                                        if (oCtrl is TextBox)
                                        {
                                            if (((TextBox)oCtrl).Name == this.TextBox004.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;
                                                
                                                try
                                                {
                                                    if (!clsPublicas.Vendedor(this.TextBox004.Text.Trim()))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Usuário não Localizado e/ou sem Acesso de Vendedor"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);
                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                        }
                                    }
                                    break;

                                case Auxiliares.Publicas.enumeCommerce.eWoocommerce:
                                    {
                                        if (oCtrl is TextBox)
                                        {
                                            // Two slots are validated here: the vendor in
                                            // TextBox003 and the contact in TextBox004, where
                                            // DesenharTela puts them for this platform.
                                            if (((TextBox)oCtrl).Name == this.TextBox003.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;

                                                try
                                                {
                                                    if (!clsPublicas.Vendedor(this.TextBox003.Text.Trim()))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Usuário não Localizado e/ou sem Acesso de Vendedor"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);
                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                            else if (((TextBox)oCtrl).Name == this.TextBox004.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;

                                                try
                                                {
                                                    if (!clsPublicas.ContatoPadrao(((TextBox)oCtrl).Text))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Contato Padrão não Localizado !"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);

                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                        }
                                    }
                                    break;

                                case Auxiliares.Publicas.enumeCommerce.eInfinite:
                                    {
                                        if (oCtrl is TextBox)
                                        {
                                            // For eInfinite, the vendor check runs on TextBox004
                                            // and the contact check on TextBox005.
                                            if (((TextBox)oCtrl).Name == this.TextBox004.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;

                                                try
                                                {
                                                    if (!clsPublicas.Vendedor(this.TextBox004.Text.Trim()))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Usuário não Localizado e/ou sem Acesso de Vendedor"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);
                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                            else if (((TextBox)oCtrl).Name == this.TextBox005.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;

                                                try
                                                {
                                                    if (!clsPublicas.ContatoPadrao(((TextBox)oCtrl).Text))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Contato Padrão não Localizado !"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);

                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                        }
                                    }
                                    break;

                                case Auxiliares.Publicas.enumeCommerce.eLinxAtatacado:
                                    {
                                        if (oCtrl is TextBox)
                                        {
                                            // Only the vendor in TextBox006 is validated for this
                                            // platform.
                                            if (((TextBox)oCtrl).Name == this.TextBox006.Name)
                                            {
                                                e.SuppressKeyPress = true;
                                                e.Handled = true;

                                                try
                                                {
                                                    if (!clsPublicas.Vendedor(this.TextBox006.Text.Trim()))
                                                    {
                                                        bProcessar = false;
                                                        MessageBox.Show(this
                                                                            , "Usuário não Localizado e/ou sem Acesso de Vendedor"
                                                                            , "Atenção"
                                                                            , MessageBoxButtons.OK
                                                                            , MessageBoxIcon.Information);
                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    bProcessar = false;
                                                    MessageBox.Show(exc.Message);
                                                }
                                            }
                                        }
                                    }
                                    break;
                            }

                            // When no check failed, the combo keeps its Enter so
                            // ComboBoxSelecionar_KeyDown can run F12. For any other control, the
                            // key is consumed and focus moves on.
                            if (bProcessar)
                            {
                                if (oCtrl is ComboBox && ((ComboBox)oCtrl).Name == this.ComboBoxSelecionar.Name)
                                {
                                    bProcessar = false;
                                }
                                else
                                {
                                    e.SuppressKeyPress = true;
                                    e.Handled = true;
                                }
                            }

                            if (bProcessar)
                            {
                                // Moves forward in tab order, to tab stops only, descending into
                                // nested controls and wrapping from the last control to the first.
                                this.SelectNextControl(this.ActiveControl
                                                            , true
                                                            , true
                                                            , true
                                                            , true);
                            }
                        }
                        break;

                    // Each handler checks its own button's Enabled flag, so F9 or F12 pressed
                    // during a save is ignored.
                    case Keys.F9:
                        this.F9Button_Click(sender, e);
                        break;

                    case Keys.F12:
                        this.F12Button_Click(sender, e);
                        break;
                }
            }
        }

        private void FormConfigeCommerce_Load(object sender, EventArgs e)
        {
            // Resets the close guard so any close starts blocked. CarregaCombo then binds the list
            // and draws the first entry.
            _bClose = false;
            CarregarContatos();
            CarregaCombo();
        }

        private void llbl001_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // Runs only when llbl001 is enabled, with a platform selected and in edit mode
                // (combo disabled). The link and both buttons are disabled for the call and
                // re-enabled in finally, however the call ends.
                if (this.llbl001.Enabled)
                {
                    this.llbl001.Enabled = false;
                    this.F9Button.Enabled = false;
                    this.F12Button.Enabled = false;

                    if (this.ComboBoxSelecionar.Text.Trim() != "")
                    {
                        if (!this.ComboBoxSelecionar.Enabled)
                        {
                            Executar_llbl001();                        
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this
                                    , ex.Message
                                    , "Erro llbl001_LinkClicked"
                                    , MessageBoxButtons.OK
                                    , MessageBoxIcon.Error);
            }
            finally
            {
                this.llbl001.Enabled = true;
                this.F9Button.Enabled = true;
                this.F12Button.Enabled = true;
            }

        }

        private void llblValorPadrao_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Resets the on-screen fields to the platform defaults. The values reach storage only
            // if F12 saves them afterwards.
            ValoresDefault();
        }

        /// <summary>
        /// Disposes the component container when there is one, then the form through the base
        /// class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null)
                {
                    this.components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout. Every control is a direct child of the form, which the constructor
        /// loop and Visivel rely on, since both walk only this.Controls. The names matter: Visivel
        /// takes each row's number from the digits in its name. The label texts set here are only
        /// initial, and DesenharTela retitles the shown ones per platform.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(clseCommerce.Forms.FormConfigeCommerce));
            this.lblMiddleLineTop = new System.Windows.Forms.Label();
            this.lblMiddleLineBottom = new System.Windows.Forms.Label();
            this.lblBottomLine = new System.Windows.Forms.Label();
            this.lblTopLine = new System.Windows.Forms.Label();
            this.lblRightLine = new System.Windows.Forms.Label();
            this.lblLeftLine = new System.Windows.Forms.Label();
            this.llblValorPadrao = new System.Windows.Forms.LinkLabel();
            this.TextBox008 = new System.Windows.Forms.TextBox();
            this.Label008 = new System.Windows.Forms.Label();
            this.TextBox007 = new System.Windows.Forms.TextBox();
            this.Label007 = new System.Windows.Forms.Label();
            this.TextBox006 = new System.Windows.Forms.TextBox();
            this.Label006 = new System.Windows.Forms.Label();
            this.TextBox002 = new System.Windows.Forms.TextBox();
            this.Label002 = new System.Windows.Forms.Label();
            this.TextBox001 = new System.Windows.Forms.TextBox();
            this.Label001 = new System.Windows.Forms.Label();
            this.TextBox005 = new System.Windows.Forms.TextBox();
            this.Label005 = new System.Windows.Forms.Label();
            this.TextBox004 = new System.Windows.Forms.TextBox();
            this.TextBox003 = new System.Windows.Forms.TextBox();
            this.Label004 = new System.Windows.Forms.Label();
            this.Label003 = new System.Windows.Forms.Label();
            this.ComboBoxSelecionar = new System.Windows.Forms.ComboBox();
            this.F12Button = new System.Windows.Forms.Button();
            this.F9Button = new System.Windows.Forms.Button();
            this.checkBox001 = new System.Windows.Forms.CheckBox();
            this.checkBox002 = new System.Windows.Forms.CheckBox();
            this.checkBox003 = new System.Windows.Forms.CheckBox();
            this.checkBox004 = new System.Windows.Forms.CheckBox();
            this.checkBox005 = new System.Windows.Forms.CheckBox();
            this.textBoxTimeOut = new System.Windows.Forms.TextBox();
            this.labelTimeOut = new System.Windows.Forms.Label();
            this.llbl001 = new System.Windows.Forms.LinkLabel();
            this.SuspendLayout();
            // 
            // lblMiddleLineTop
            // 
            this.lblMiddleLineTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineTop.Location = new System.Drawing.Point(14, 52);
            this.lblMiddleLineTop.Name = "lblMiddleLineTop";
            this.lblMiddleLineTop.Size = new System.Drawing.Size(443, 2);
            this.lblMiddleLineTop.TabIndex = 30;
            // 
            // lblMiddleLineBottom
            // 
            this.lblMiddleLineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblMiddleLineBottom.Location = new System.Drawing.Point(13, 324);
            this.lblMiddleLineBottom.Name = "lblMiddleLineBottom";
            this.lblMiddleLineBottom.Size = new System.Drawing.Size(443, 2);
            this.lblMiddleLineBottom.TabIndex = 31;
            // 
            // lblBottomLine
            // 
            this.lblBottomLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblBottomLine.Location = new System.Drawing.Point(14, 375);
            this.lblBottomLine.Name = "lblBottomLine";
            this.lblBottomLine.Size = new System.Drawing.Size(443, 2);
            this.lblBottomLine.TabIndex = 32;
            // 
            // lblTopLine
            // 
            this.lblTopLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblTopLine.Location = new System.Drawing.Point(13, 10);
            this.lblTopLine.Name = "lblTopLine";
            this.lblTopLine.Size = new System.Drawing.Size(443, 2);
            this.lblTopLine.TabIndex = 27;
            // 
            // lblRightLine
            // 
            this.lblRightLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblRightLine.Location = new System.Drawing.Point(455, 10);
            this.lblRightLine.Name = "lblRightLine";
            this.lblRightLine.Size = new System.Drawing.Size(2, 365);
            this.lblRightLine.TabIndex = 29;
            // 
            // lblLeftLine
            // 
            this.lblLeftLine.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblLeftLine.Location = new System.Drawing.Point(13, 10);
            this.lblLeftLine.Name = "lblLeftLine";
            this.lblLeftLine.Size = new System.Drawing.Size(2, 366);
            this.lblLeftLine.TabIndex = 28;
            // 
            // llblValorPadrao
            // 
            this.llblValorPadrao.AutoSize = true;
            this.llblValorPadrao.Location = new System.Drawing.Point(26, 343);
            this.llblValorPadrao.Name = "llblValorPadrao";
            this.llblValorPadrao.Size = new System.Drawing.Size(68, 13);
            this.llblValorPadrao.TabIndex = 24;
            this.llblValorPadrao.TabStop = true;
            this.llblValorPadrao.Text = "Valor Padrão";
            this.llblValorPadrao.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llblValorPadrao_LinkClicked);
            // 
            // TextBox008
            // 
            this.TextBox008.Location = new System.Drawing.Point(228, 251);
            this.TextBox008.MaxLength = 200;
            this.TextBox008.Name = "TextBox008";
            this.TextBox008.Size = new System.Drawing.Size(217, 20);
            this.TextBox008.TabIndex = 18;
            // 
            // Label008
            // 
            this.Label008.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label008.Location = new System.Drawing.Point(26, 252);
            this.Label008.Name = "Label008";
            this.Label008.Size = new System.Drawing.Size(192, 17);
            this.Label008.TabIndex = 17;
            this.Label008.Text = "Trace - Log";
            this.Label008.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox007
            // 
            this.TextBox007.Location = new System.Drawing.Point(228, 224);
            this.TextBox007.MaxLength = 200;
            this.TextBox007.Name = "TextBox007";
            this.TextBox007.Size = new System.Drawing.Size(217, 20);
            this.TextBox007.TabIndex = 16;
            // 
            // Label007
            // 
            this.Label007.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label007.Location = new System.Drawing.Point(26, 225);
            this.Label007.Name = "Label007";
            this.Label007.Size = new System.Drawing.Size(192, 17);
            this.Label007.TabIndex = 15;
            this.Label007.Text = "Trace - Log";
            this.Label007.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox006
            // 
            this.TextBox006.Location = new System.Drawing.Point(228, 196);
            this.TextBox006.MaxLength = 200;
            this.TextBox006.Name = "TextBox006";
            this.TextBox006.Size = new System.Drawing.Size(217, 20);
            this.TextBox006.TabIndex = 14;
            // 
            // Label006
            // 
            this.Label006.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label006.Location = new System.Drawing.Point(26, 197);
            this.Label006.Name = "Label006";
            this.Label006.Size = new System.Drawing.Size(192, 17);
            this.Label006.TabIndex = 13;
            this.Label006.Text = "Trace - Log";
            this.Label006.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox002
            // 
            this.TextBox002.Location = new System.Drawing.Point(228, 88);
            this.TextBox002.MaxLength = 200;
            this.TextBox002.Name = "TextBox002";
            this.TextBox002.Size = new System.Drawing.Size(217, 20);
            this.TextBox002.TabIndex = 6;
            // 
            // Label002
            // 
            this.Label002.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label002.Location = new System.Drawing.Point(26, 89);
            this.Label002.Name = "Label002";
            this.Label002.Size = new System.Drawing.Size(192, 17);
            this.Label002.TabIndex = 5;
            this.Label002.Text = "Arquivo Operadora";
            this.Label002.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox001
            // 
            this.TextBox001.Location = new System.Drawing.Point(228, 61);
            this.TextBox001.MaxLength = 200;
            this.TextBox001.Name = "TextBox001";
            this.TextBox001.Size = new System.Drawing.Size(217, 20);
            this.TextBox001.TabIndex = 4;
            // 
            // Label001
            // 
            this.Label001.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label001.Location = new System.Drawing.Point(26, 62);
            this.Label001.Name = "Label001";
            this.Label001.Size = new System.Drawing.Size(192, 17);
            this.Label001.TabIndex = 3;
            this.Label001.Text = "Caminho da Instalação";
            this.Label001.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox005
            // 
            this.TextBox005.Location = new System.Drawing.Point(228, 169);
            this.TextBox005.MaxLength = 200;
            this.TextBox005.Name = "TextBox005";
            this.TextBox005.Size = new System.Drawing.Size(217, 20);
            this.TextBox005.TabIndex = 12;
            // 
            // Label005
            // 
            this.Label005.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label005.Location = new System.Drawing.Point(26, 170);
            this.Label005.Name = "Label005";
            this.Label005.Size = new System.Drawing.Size(192, 17);
            this.Label005.TabIndex = 11;
            this.Label005.Text = "Trace - Log";
            this.Label005.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // TextBox004
            // 
            this.TextBox004.Location = new System.Drawing.Point(228, 142);
            this.TextBox004.MaxLength = 200;
            this.TextBox004.Name = "TextBox004";
            this.TextBox004.Size = new System.Drawing.Size(217, 20);
            this.TextBox004.TabIndex = 10;
            // 
            // TextBox003
            // 
            this.TextBox003.Location = new System.Drawing.Point(228, 115);
            this.TextBox003.MaxLength = 200;
            this.TextBox003.Name = "TextBox003";
            this.TextBox003.Size = new System.Drawing.Size(217, 20);
            this.TextBox003.TabIndex = 8;
            // 
            // Label004
            // 
            this.Label004.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label004.Location = new System.Drawing.Point(26, 143);
            this.Label004.Name = "Label004";
            this.Label004.Size = new System.Drawing.Size(192, 17);
            this.Label004.TabIndex = 9;
            this.Label004.Text = "Resposta";
            this.Label004.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // Label003
            // 
            this.Label003.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Label003.Location = new System.Drawing.Point(26, 116);
            this.Label003.Name = "Label003";
            this.Label003.Size = new System.Drawing.Size(192, 17);
            this.Label003.TabIndex = 7;
            this.Label003.Text = "Envio";
            this.Label003.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // ComboBoxSelecionar
            // 
            this.ComboBoxSelecionar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ComboBoxSelecionar.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Bold);
            this.ComboBoxSelecionar.FormattingEnabled = true;
            this.ComboBoxSelecionar.Location = new System.Drawing.Point(29, 20);
            this.ComboBoxSelecionar.Name = "ComboBoxSelecionar";
            this.ComboBoxSelecionar.Size = new System.Drawing.Size(248, 24);
            this.ComboBoxSelecionar.TabIndex = 0;
            this.ComboBoxSelecionar.SelectedIndexChanged += new System.EventHandler(this.ComboBoxSelecionar_SelectedIndexChanged);
            this.ComboBoxSelecionar.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ComboBoxSelecionar_KeyDown);
            // 
            // F12Button
            // 
            this.F12Button.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.F12Button.Image = ((System.Drawing.Image)(resources.GetObject("F12Button.Image")));
            this.F12Button.Location = new System.Drawing.Point(244, 335);
            this.F12Button.Name = "F12Button";
            this.F12Button.Size = new System.Drawing.Size(75, 31);
            this.F12Button.TabIndex = 26;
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
            this.F9Button.Location = new System.Drawing.Point(152, 335);
            this.F9Button.Name = "F9Button";
            this.F9Button.Size = new System.Drawing.Size(75, 31);
            this.F9Button.TabIndex = 25;
            this.F9Button.Text = "F9";
            this.F9Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.F9Button.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText;
            this.F9Button.UseVisualStyleBackColor = true;
            this.F9Button.Click += new System.EventHandler(this.F9Button_Click);
            // 
            // checkBox001
            // 
            this.checkBox001.AutoSize = true;
            this.checkBox001.Location = new System.Drawing.Point(29, 279);
            this.checkBox001.Name = "checkBox001";
            this.checkBox001.Size = new System.Drawing.Size(92, 17);
            this.checkBox001.TabIndex = 19;
            this.checkBox001.Text = "checkBox001";
            this.checkBox001.UseVisualStyleBackColor = true;
            // 
            // checkBox002
            // 
            this.checkBox002.AutoSize = true;
            this.checkBox002.Location = new System.Drawing.Point(137, 279);
            this.checkBox002.Name = "checkBox002";
            this.checkBox002.Size = new System.Drawing.Size(92, 17);
            this.checkBox002.TabIndex = 20;
            this.checkBox002.Text = "checkBox002";
            this.checkBox002.UseVisualStyleBackColor = true;
            // 
            // checkBox003
            // 
            this.checkBox003.AutoSize = true;
            this.checkBox003.Location = new System.Drawing.Point(245, 279);
            this.checkBox003.Name = "checkBox003";
            this.checkBox003.Size = new System.Drawing.Size(92, 17);
            this.checkBox003.TabIndex = 21;
            this.checkBox003.Text = "checkBox003";
            this.checkBox003.UseVisualStyleBackColor = true;
            // 
            // checkBox004
            // 
            this.checkBox004.AutoSize = true;
            this.checkBox004.Location = new System.Drawing.Point(353, 279);
            this.checkBox004.Name = "checkBox004";
            this.checkBox004.Size = new System.Drawing.Size(92, 17);
            this.checkBox004.TabIndex = 22;
            this.checkBox004.Text = "checkBox004";
            this.checkBox004.UseVisualStyleBackColor = true;
            // 
            // checkBox005
            // 
            this.checkBox005.AutoSize = true;
            this.checkBox005.Location = new System.Drawing.Point(29, 302);
            this.checkBox005.Name = "checkBox005";
            this.checkBox005.Size = new System.Drawing.Size(92, 17);
            this.checkBox005.TabIndex = 23;
            this.checkBox005.Text = "checkBox005";
            this.checkBox005.UseVisualStyleBackColor = true;
            // 
            // textBoxTimeOut
            // 
            this.textBoxTimeOut.Location = new System.Drawing.Point(353, 21);
            this.textBoxTimeOut.MaxLength = 200;
            this.textBoxTimeOut.Name = "textBoxTimeOut";
            this.textBoxTimeOut.Size = new System.Drawing.Size(92, 20);
            this.textBoxTimeOut.TabIndex = 2;
            // 
            // labelTimeOut
            // 
            this.labelTimeOut.AutoSize = true;
            this.labelTimeOut.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelTimeOut.Location = new System.Drawing.Point(283, 22);
            this.labelTimeOut.Name = "labelTimeOut";
            this.labelTimeOut.Size = new System.Drawing.Size(55, 15);
            this.labelTimeOut.TabIndex = 1;
            this.labelTimeOut.Text = "TimeOut";
            this.labelTimeOut.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // llbl001
            // 
            this.llbl001.Location = new System.Drawing.Point(225, 303);
            this.llbl001.Name = "llbl001";
            this.llbl001.Size = new System.Drawing.Size(217, 13);
            this.llbl001.TabIndex = 33;
            this.llbl001.TabStop = true;
            this.llbl001.Text = "[llbl001]";
            this.llbl001.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.llbl001.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llbl001_LinkClicked);
            // 
            // FormConfigeCommerce
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(470, 386);
            this.Controls.Add(this.llbl001);
            this.Controls.Add(this.labelTimeOut);
            this.Controls.Add(this.textBoxTimeOut);
            this.Controls.Add(this.checkBox005);
            this.Controls.Add(this.checkBox003);
            this.Controls.Add(this.checkBox004);
            this.Controls.Add(this.checkBox002);
            this.Controls.Add(this.checkBox001);
            this.Controls.Add(this.lblMiddleLineTop);
            this.Controls.Add(this.lblMiddleLineBottom);
            this.Controls.Add(this.lblBottomLine);
            this.Controls.Add(this.lblTopLine);
            this.Controls.Add(this.lblRightLine);
            this.Controls.Add(this.lblLeftLine);
            this.Controls.Add(this.llblValorPadrao);
            this.Controls.Add(this.TextBox008);
            this.Controls.Add(this.Label008);
            this.Controls.Add(this.TextBox007);
            this.Controls.Add(this.Label007);
            this.Controls.Add(this.TextBox006);
            this.Controls.Add(this.Label006);
            this.Controls.Add(this.TextBox002);
            this.Controls.Add(this.Label002);
            this.Controls.Add(this.TextBox001);
            this.Controls.Add(this.Label001);
            this.Controls.Add(this.TextBox005);
            this.Controls.Add(this.Label005);
            this.Controls.Add(this.TextBox004);
            this.Controls.Add(this.TextBox003);
            this.Controls.Add(this.Label004);
            this.Controls.Add(this.Label003);
            this.Controls.Add(this.ComboBoxSelecionar);
            this.Controls.Add(this.F12Button);
            this.Controls.Add(this.F9Button);
            this.Name = "FormConfigeCommerce";
            this.Text = "FormConfigeCommerce";
            this.Activated += new System.EventHandler(this.FormConfigeCommerce_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormConfigeCommerce_FormClosing);
            this.Load += new System.EventHandler(this.FormConfigeCommerce_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormConfigeCommerce_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
