/*
 * A Windows Forms dialog with seven trimmed text fields that guards against leaving with unsaved
 * edits. Load stores a tab-joined snapshot of the fields. F9 (button or key) rebuilds that string
 * and asks for confirmation if it differs, then closes. Any other close attempt goes through
 * FormClosing, which runs the same F9 check, while the title-bar close is disabled and system
 * close commands are turned into showing the desktop. F12 only puts focus back on the first field.
 */
using Auxiliares;
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace clsTEF.Class.PIX_Matera
{
    public partial class FormCadastrarBanco : Form
    {
        private ToolTip toolTip = new ToolTip();

        public clsPIX_Matera _oTEF;
        /// <summary>
        /// Set only on the confirmed F9 path; FormClosing lets the close proceed only once this is
        /// true.
        /// </summary>
        private bool _bClose;
        /// <summary>
        /// Baseline taken in Load and compared against the live fields by F9 to detect edits.
        /// </summary>
        private string _sGuardaDados = "";
        /// <summary>
        /// Makes the Activated focus nudge run once per form instance.
        /// </summary>
        private bool _bActivated;

        public FormCadastrarBanco()
        {
            InitializeComponent();
            // Lets the form's KeyDown see Enter, F9 and F12 before the focused text box does.
            this.KeyPreview = true;
            this.MinimizeBox = true;
            this.ShowIcon = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Configurar eCommerce - Correios";
            // Locks the designer size as the smallest size, so anchored controls never overlap
            // when shrunk.
            this.MinimumSize = new Size(this.Width, this.Height);
            this.ControlBox = true;
            this.ShowInTaskbar = false;
            // Ajusta os controles para responsividade
            foreach (Control ctrl in this.Controls)
            {
                // Not an else-if: a LinkLabel is also a Label, so it first gets Left here and then
                // Bottom|Right from the next test.
                if (ctrl is Label)
                    (ctrl as Label).Anchor = AnchorStyles.Left;
                if (ctrl is LinkLabel)
                    (ctrl as LinkLabel).Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                else if (ctrl is TextBox)
                    (ctrl as TextBox).Anchor = AnchorStyles.Left | AnchorStyles.Right;
                else if (ctrl is Button)
                    (ctrl as Button).Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                else if (ctrl is ComboBox)
                    (ctrl as ComboBox).Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            }
            // Runs after the loop and overrides the Left anchor it gave the frame lines, so the
            // frame stretches with the window.
            lblTopLine.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            lblMiddleLineBottom.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblBottomLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            // Anchoring to Bottom alone keeps the buttons at the bottom edge and shifts them by
            // half of any width change, so they stay centred.
            F9Button.Anchor = AnchorStyles.Bottom;
            F12Button.Anchor = AnchorStyles.Bottom;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // CS_NOCLOSE greys out the title-bar close button and the Close item of the system
                // menu.
                cp.ClassStyle |= 0x0200; // CS_NOCLOSE 
                return cp;
            }
        }

        protected override void WndProc(ref Message m)
        {
            var WM_SYSCOMMAND = 0x0112;
            var SC_CLOSE = 0xF060;

            // SC_CLOSE, for example from Alt+F4, is swallowed here: returning before base.WndProc
            // keeps the form open.
            if (m.Msg == WM_SYSCOMMAND)
            {
                /// MINIMIZA TODAS AS JANELAS
                if (m.WParam.ToInt32() == SC_CLOSE)
                {
                    Publicas.objAUX.MostrarDesktop();
                    return;
                }
            }
            base.WndProc(ref m);
        }

        /// <summary>
        /// Each trimmed field is followed by a tab, including the last. Example: fields "C:\App",
        /// "x" and five empty ones give "C:\App\tx\t\t\t\t\t\t". Edits that only add surrounding
        /// spaces therefore do not count as changes.
        /// </summary>
        private string MontaDadosString()
        {
            string sRetVal;
            sRetVal = "";
            sRetVal += TextBox001.Text.Trim() + '\t';
            sRetVal += TextBox002.Text.Trim() + '\t';
            sRetVal += TextBox003.Text.Trim() + '\t';
            sRetVal += TextBox004.Text.Trim() + '\t';
            sRetVal += TextBox005.Text.Trim() + '\t';
            sRetVal += TextBox006.Text.Trim() + '\t';
            sRetVal += TextBox007.Text.Trim() + '\t';
            return sRetVal;
        }

        /// <summary>
        /// Shows controls by the number in their name, e.g. "TextBox003" gives 3. With iNivel 3,
        /// items 001 to 003 are visible and the rest hidden; bExibir true disables them. Names with
        /// no number, like "Label", parse to 0 and are visible only when iNivel &gt; 1.
        /// </summary>
        private void Visivel(int iNivel, bool bExibir, int iCheckBox)
        {
            int iIndex = -1;
            foreach (Control ctrl in this.Controls)
            {
                string sName = ctrl.GetType().ToString();
                if (ctrl is LinkLabel)
                {
                    // Any link label with a positive suffix, such as llbl001, is always hidden and
                    // disabled, whatever the level.
                    int.TryParse((ctrl as LinkLabel).Name.ToLower().Replace("llbl", ""), out iIndex);
                    if (iIndex > 0)
                    {
                        (ctrl as LinkLabel).Visible = false;
                        (ctrl as LinkLabel).Enabled = false;
                    }
                }
                else if (ctrl is Label)
                {
                    // Skips the frame labels, whose names contain "line", so the border stays
                    // visible at every level.
                    if ((ctrl as Label).Name.IndexOf("line", StringComparison.InvariantCultureIgnoreCase) == -1)
                    {
                        int.TryParse((ctrl as Label).Name.ToLower().Replace("label", ""), out iIndex);
                        if (iIndex > 0)
                        {
                            (ctrl as Label).Visible = (iNivel >= 1 && !(iIndex > iNivel));
                            (ctrl as Label).Enabled = (!bExibir);
                        }
                        else
                            (ctrl as Label).Visible = (iNivel > 1);
                    }
                }
                else if (ctrl is TextBox)
                {
                    int.TryParse((ctrl as TextBox).Name.ToLower().Replace("textbox", ""), out iIndex);
                    if (iIndex > 0)
                    {
                        (ctrl as TextBox).Visible = (iNivel >= 1 && !(iIndex > iNivel));
                        (ctrl as TextBox).Enabled = (!bExibir);
                    }
                    else
                        (ctrl as TextBox).Visible = (iNivel > 1);
                }
                else if (ctrl is ComboBox)
                {
                    if (!bExibir)
                    {
                        (ctrl as ComboBox).Enabled = (iNivel <= 0);
                    }
                    else
                        (ctrl as ComboBox).Enabled = true;
                }
            }

            // The check-box pass uses iCheckBox as its level; a negative value leaves check boxes
            // untouched.
            if (iCheckBox >= 0)
            {
                foreach (Control ctrl in this.Controls)
                {
                    string sName = ctrl.GetType().ToString();
                    if (ctrl is CheckBox)
                    {
                        int.TryParse((ctrl as CheckBox).Name.ToLower().Replace("checkbox", ""), out iIndex);
                        if (iIndex > 0)
                        {
                            (ctrl as CheckBox).Visible = (iCheckBox >= 1 && !(iIndex > iCheckBox));
                            (ctrl as CheckBox).Enabled = (!bExibir);
                        }
                        else
                            (ctrl as CheckBox).Visible = (iCheckBox > 1);
                    }
                }
            }
        }
        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                // Needed because the key handler calls this directly; while the prompt is open the
                // buttons are disabled, so a second F9 does nothing.
                if (F9Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;
                    DialogResult dlgResult = DialogResult.Yes;
                    // Prompts only when the fields differ from the Load snapshot; the default
                    // button is No.
                    if (this._sGuardaDados != MontaDadosString())
                    {
                        dlgResult = MessageBox.Show(this, "Os Dados Alterados Serão Ignorados !\nConfirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                    }
                    if (dlgResult == DialogResult.Yes)
                    {
                        // Must be set before Close so FormClosing does not cancel this close.
                        this._bClose = true;
                        this.Close();
                    }
                    else
                    {
                        // On No the form stays open, so both buttons are made usable again.
                        F9Button.Enabled = true;
                        F12Button.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }

        private void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                // The finally block re-enables both buttons even if selecting the text throws.
                if (F12Button.Enabled)
                {
                    F9Button.Enabled = false;
                    F12Button.Enabled = false;
                    this.TextBox001.Select();
                    this.TextBox001.SelectAll();
                }
            }

            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
            finally
            {
                F9Button.Enabled = true;
                F12Button.Enabled = true;
            }
        }



        private void FormCadastrarBanco_Activated(object sender, EventArgs e)
        {
            if (!_bActivated)
            {
                this._bActivated = true;
                // Shift+Tab followed by Tab moves focus away and back once the form is first
                // shown; SendWait blocks until both keys are processed.
                SendKeys.SendWait("+{TAB}");
                SendKeys.SendWait("{TAB}");
            }
        }

        private void FormCadastrarBanco_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Any close that did not come through the F9 confirmation runs that check; if the user
            // answers No, _bClose stays false and the close is cancelled.
            if (!this._bClose)
            {
                this.F9Button_Click(null, new EventArgs());
                e.Cancel = !this._bClose;
            }
        }

        private void FormCadastrarBanco_KeyDown(object sender, KeyEventArgs e)
        {
            // Keys pressed with Shift, Ctrl or Alt are ignored entirely.
            if (e.Modifiers == 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.Return:
                        if (1 == 1)
                        {
                            Control ctrl = this.ActiveControl;
                            // Suppressing the key stops the text box from receiving Enter. Focus
                            // then moves forward in tab order among tab stops, including nested
                            // controls, and wraps from the last to the first.
                            e.SuppressKeyPress = true;
                            e.Handled = true;
                            this.SelectNextControl(this.ActiveControl, true, true, true, true);
                        }
                        break;
                    case Keys.F9:
                        this.F9Button_Click(sender, e);
                        break;
                    case Keys.F12:
                        this.F12Button_Click(sender, e);
                        break;
                }
            }
        }

        private void FormCadastrarBanco_Load(object sender, EventArgs e)
        {
            // Times are in milliseconds: the tip appears after 0.5 s and stays for 5 s.
            this.toolTip.AutoPopDelay = 5000;
            this.toolTip.InitialDelay = 500;
            this.toolTip.ReshowDelay = 500;
            this.toolTip.ShowAlways = true;

            this._bClose = false;
            // Text placed in the boxes before the form loads becomes part of the baseline, so only
            // later edits trigger the F9 prompt.
            this._sGuardaDados = MontaDadosString();

        }

        private async void llbl001_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {

        }
    }
}
