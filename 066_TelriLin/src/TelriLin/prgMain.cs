/*
 * Starts the Windows Forms application and passes the command-line arguments to frmMain, which
 * does all the work.
 */
using System;
using System.Windows.Forms;

namespace TelriLin
{
    static class prgMain
    {
        [STAThread]
        static void Main(String[] sParams)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmMain(sParams));
        }
    }
}
