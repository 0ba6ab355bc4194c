using System;
using System.Windows.Forms;

namespace TalmeVik
    {
    static class Program
        {
        /// <summary>
        /// O ponto de entrada principal para o aplicativo.
        /// </summary>
        [STAThread]
        static void Main(string[] oParams)
            {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // Command-line arguments are handed to the main form before the message loop starts.
            Application.Run(new FormMain() { osParams = oParams });
            }
        }
    }
