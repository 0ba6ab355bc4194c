/*
 * Shows a read-only log window that displays only entries for one partner and sub-item. On the
 * first activation it subscribes onThreadDisplayLogTarefa to _IObject.DisplayLogTarefa, and it
 * unsubscribes only when a close is allowed to go through. Each entry is moved to the UI thread,
 * given a timestamp and put at the top of the log. Every close goes through F9Button_Click, the
 * only place that sets _bClose. The window's close button is disabled and minimize is intercepted,
 * so callers must set _enumERPParceiros, _sSubItem and _IObject before the form is first
 * activated.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Linq;
using System.Drawing;
using Auxiliares;

namespace clsIntegracoes.Forms
{
    public partial class FormLogTarefas : Form
    {
        /// <summary>
        /// An incoming entry is shown only when both its partner and its sub-item equal these two
        /// fields.
        /// </summary>
        public Auxiliares.Publicas.enumERPParceiros _enumERPParceiros;
        public string _sSubItem;
        /// <summary>
        /// FormClosing cancels any close while this is still false.
        /// </summary>
        private bool _bClose = false;
        /// <summary>
        /// Activated fires each time the form gains focus, so this flag keeps the handler from
        /// being attached more than once; each extra subscription would show every entry again.
        /// </summary>
        private bool _bActivated = false;

        /// <summary>
        /// Source of the DisplayLogTarefa event; when it is null nothing is subscribed and the log
        /// stays empty.
        /// </summary>
        public IInterface _IObject;

        public FormLogTarefas()
        {
            InitializeComponent();

            KeyPreview = true;
            MinimizeBox = true;
            ShowIcon = false;
            StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Log Tarefas";
            // The designer size becomes the minimum, so the form can only grow; the anchors below
            // stretch the log and frame lines and keep F9 at the bottom.
            this.MinimumSize = new System.Drawing.Size(Width, Height);
            ControlBox = true;
            ShowInTaskbar = false;

            richTextBoxLog.BackColor = Color.White;
            richTextBoxLog.ForeColor = Color.Black;
            richTextBoxLog.ReadOnly = true;

            F9Button.Anchor = AnchorStyles.Bottom;
            richTextBoxLog.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblTopLine.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            lblLeftLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left;
            lblRightLine.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Right;
            lblMiddleLineBottom.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lblBottomLine.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
        }

        protected override CreateParams CreateParams
        {
            get
            {
                // This window class style disables the Close item in the system menu and the
                // title-bar X.
                const int CS_NOCLOSE = 0x0200;

                CreateParams createParams = base.CreateParams;

                createParams.ClassStyle |= CS_NOCLOSE;

                return createParams;
            }
        }

        protected override void WndProc(ref Message m)
        {
            const int WM_SYSCOMMAND = 0x0112;
            const int SC_MINIMIZE = 0xF020;

            switch (m.Msg)
            {
                case WM_SYSCOMMAND:
                    {
                        // Minimize is handled here instead: MostrarDesktop is called and the
                        // message never reaches base.WndProc, so the form itself is not minimized.
                        if ((m.WParam).ToInt32() == SC_MINIMIZE)
                        {
                            Publicas.objAUX.MostrarDesktop();

                            return;
                        }
                    }
                    break;
            }

            base.WndProc(ref m);
        }

        /// <summary>
        /// Called from any thread. When sFuncao is "M" the entry overwrites the top line; any other
        /// value adds the entry as a new top line, so the newest entry is always first.
        /// </summary>
        private void onThreadDisplayLogTarefa(Publicas.enumERPParceiros enumERPParceiros, string sTexto, string sSubItem, string sFuncao)
        {
            if (!richTextBoxLog.IsDisposed)
            {
                if (richTextBoxLog.InvokeRequired)
                {
                    // BeginInvoke queues this same method on the UI thread without blocking the
                    // caller, and the queued call then takes the else branch.
                    richTextBoxLog.BeginInvoke(new Action<Publicas.enumERPParceiros, string, string, string>(onThreadDisplayLogTarefa), new object[] { enumERPParceiros, sTexto, sSubItem, sFuncao });
                }
                else
                {
                    try
                    {
                        if (enumERPParceiros == _enumERPParceiros && _sSubItem == sSubItem)
                        {
                            // Once the text passes 5000 characters, only the first two lines are
                            // kept, which are the newest entries.
                            if (richTextBoxLog.Text.Count() > 5000) richTextBoxLog.Text = richTextBoxLog.Lines[0] + '\n' + richTextBoxLog.Lines[1];

                            // Non-empty text gets a prefix of the form "[dd/MM/yyyy HH:mm:ss]"
                            // plus a tab; empty text gets no stamp and adds a blank line.
                            sTexto = (sTexto != string.Empty ? '[' + DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "]\t" : "") + sTexto;

                            switch (sFuncao)
                            {
                                case "M":
                                    // For "M", if the text is "a\nb" and the entry is "c", the
                                    // result is "c\nb". If there is no newline yet, the entry is
                                    // added above the old text instead.
                                    int iIndex = richTextBoxLog.Text.IndexOf('\n');
                                    if (iIndex > -1)
                                    {
                                        richTextBoxLog.Text = sTexto + richTextBoxLog.Text.Substring(iIndex);
                                    }
                                    else
                                    {
                                        richTextBoxLog.Text = sTexto + '\n' + richTextBoxLog.Text;
                                    }
                                    break;

                                default:
                                    richTextBoxLog.Text = sTexto + '\n' + richTextBoxLog.Text;
                                    break;
                            }
                        }
                    }
                    catch (Exception)
                    {

                    }
                }
            }
        }

        /// <summary>
        /// Replaces one line by selecting from its first character up to the character before the
        /// next line starts, or up to the end of the text for the last line, so the line break is
        /// kept. If the box is empty, the whole text is set.
        /// </summary>
        void changeLine(RichTextBox RTB, int line, string text)
        {
            if (RTB.Lines.Count() > 0)
            {
                int start = RTB.GetFirstCharIndexFromLine(line);
                int end = (line < RTB.Lines.Count() - 1) ?
                           RTB.GetFirstCharIndexFromLine(line + 1) - 1 :
                           RTB.Text.Length;

                RTB.Select(start, end - start);
                RTB.SelectedText = text;
            }
            else RTB.Text = text;
        }

        private void F9Button_Click(object sender, EventArgs e)
        {
            try
            {
                // Disabling the button first means a second click or F9 press is ignored while the
                // close is running; the catch enables it again so the user can retry.
                if (F9Button.Enabled)
                {
                    F9Button.Enabled = false;

                    _bClose = true;

                    this.Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(this, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error);

                F9Button.Enabled = true;
            }
        }

        private void FormLogTarefas_Activated(object sender, EventArgs e)
        {
            if (!_bActivated)
            {
                _bActivated = true;

                if (_IObject != null)
                {
                    _IObject.DisplayLogTarefa += onThreadDisplayLogTarefa;
                }
            }
        }

        private void FormLogTarefas_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Any close request that did not come from F9 runs the F9 path first. The request is
            // cancelled only if that path failed to set _bClose.
            if (!_bClose)
            {
                F9Button_Click(null, new EventArgs());

                e.Cancel = !_bClose;
            }

            // The handler is detached only when the form really closes, so later entries do not
            // reach a disposed form.
            if (!e.Cancel)
            {
                if (_IObject != null)
                {
                    _IObject.DisplayLogTarefa -= onThreadDisplayLogTarefa;
                }
            }
        }

        private void FormLogTarefas_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview lets the form see keys before its controls. Return moves focus forward
            // and is suppressed, and F9 closes the form.
            if (e.Modifiers == Keys.None)
            {
                switch (e.KeyCode)
                {
                    case Keys.Return:
                        {
                            Control c = null;
                            bool bProximo = c == null || c.Visible;
                            c = this.ActiveControl;

                            if (bProximo)
                            {
                                e.SuppressKeyPress = true;
                                e.Handled = true;
                            }

                            // Moves to the next tab stop in forward order, including nested
                            // controls, and wraps around at the end.
                            if (bProximo) this.SelectNextControl(this.ActiveControl, true, true, true, true);
                        }
                        break;

                    case Keys.F9:
                        {
                            F9Button_Click(sender, e);
                        }
                        break;

                    case Keys.F12:
                        {
                        }
                        break;
                }
            }
        }

        private void FormLogTarefas_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (this.ActiveControl is TextBox)
            {
                string sTextBox = (this.ActiveControl as TextBox).Name.ToUpper();
            }
        }

        private void FormLogTarefas_Load(object sender, EventArgs e)
        {
            // Each load starts with _bClose false, so closing again requires the F9 path.
            _bClose = false;
        }
    }
}
