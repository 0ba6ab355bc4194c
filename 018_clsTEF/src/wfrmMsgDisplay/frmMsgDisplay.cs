/*
 * A read-only, scrollable text window. LayOut "0" stretches it down the right edge of the screen's
 * working area; the tick of tmrClose closes it.
 */
using System;
using System.Windows.Forms;

namespace wfrmMsgDisplay
{
    public partial class frmMsgDisplay : Form
    {
        public frmMsgDisplay(Form form) {InitializeComponent();}

        /// <summary>
        /// For "0", the right edge is aligned with the working area and the height set to its full
        /// height. Other values leave the position unchanged.
        /// </summary>
        public void LayOut(String sTipo)
        {
            if(sTipo == "0")
            {
                // Get the desktop working area and place the window along its right edge at full height
                System.Drawing.Rectangle workingArea = System.Windows.Forms.Screen.GetWorkingArea(this);
                this.Location = new System.Drawing.Point(workingArea.Right - Size.Width, workingArea.Top);
                this.Height = workingArea.Height;
            }
            Application.DoEvents();
        }
        private void tmrClose_Tick(object sender, EventArgs e) { Close(); }

        private void frmMsgDisplay_Load(object sender, EventArgs e)
        {
            rtbMsg.ReadOnly = true;
            rtbMsg.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Both;
            Application.DoEvents();
        }
    }
}
