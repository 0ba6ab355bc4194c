/*
 * A read-only result window that collects text lines through Display. Once shown, it closes after
 * _iShow seconds when that is positive, or when Escape is pressed, which KeyPreview lets the form
 * catch.
 */
using System;
using System.Windows.Forms;

namespace wfrmMsgRetorno
{
    public partial class frmMsgDisplay : Form
    {
        /// <summary>
        /// How a result is shown, as the seconds the window stays open (_iShow): information waits
        /// for the operator, a receipt closes by itself.
        /// </summary>
        public enum Type
        {
            MsgInformation = 0,
            MsgImpressao = 5
        }

        public frmMsgDisplay(Form form)
        {
            // Designer
            InitializeComponent();
        }

        private void frmMsgRetorno_Load(object sender, EventArgs e)
        {
            this.KeyPreview = true;
            rtbMsg.ReadOnly = true;
            rtbMsg.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Both;
            Application.DoEvents();
        }

        private void frmMsgRetorno_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyValue == 27) { Close(); }
        }

        private void frmMsgRetorno_Shown(object sender, EventArgs e)
        {
            // _iShow 5 gives a 5000 ms interval, so the window closes itself once after five
            // seconds; 0 or -1 keep it open until Escape.
            if (_iShow > 0)
            {
                tmrClose.Interval = _iShow * 1000;
                tmrClose.Enabled = true;
            }
        }

        public void Display(string sTxt)
        {
            // Appends, so successive calls build up one line each.
            rtbMsg.Text += sTxt + System.Environment.NewLine;
            Application.DoEvents();
        }

        private void tmrClose_Tick(object sender, EventArgs e)
        {
            Close();
        }
    }
}
