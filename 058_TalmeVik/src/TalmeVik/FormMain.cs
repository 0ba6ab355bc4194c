using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Auxiliares;
using ClassNota;

namespace TalmeVik
{
    /// <summary>
    /// The integrator's log window. Its first argument names the integration (a clsInvoicy.enumIntegracao
    /// member, as the point of sale's "Exe Integrador" setting gives it; IntegradorInvoicySS without one),
    /// whose service settings clsInvoicy reads from kprnfeintegrador.ini in the working folder. The same
    /// file's section "InvoicyWS Integrador" gives the send folder (Envio), the response folder
    /// (Resposta), whether the NF-e is shown before it is sent (Exibir Dados NFe de Envio, S/N) and the
    /// files' encoding (Encoding). Each export file found in the send folder goes to the integrator,
    /// which writes its response file; the export file is then deleted, or kept for the next round
    /// when it could not be read.
    /// </summary>
    public class FormMain : Form
    {
        public string[] osParams;
        readonly clsInvoicyIntegrador oIntegrador = new clsInvoicyIntegrador();
        readonly ListBox lstLog = new ListBox { Dock = DockStyle.Fill, Font = new Font(FontFamily.GenericMonospace, 9f), IntegralHeight = false };
        readonly Timer tmrEnvio = new Timer { Interval = 1000 };

        public FormMain()
        {
            Text = "Integrador NFe (Invoicy)";
            ClientSize = new Size(640, 360);
            Controls.Add(lstLog);
            oIntegrador.formTela = this;
            oIntegrador.onDisplayLogTarefa = DisplayLogTarefa;
            Load += FormMain_Load;
            // The round runs from the message loop, not inside the tick, so the dialogs it opens get
            // their own timers.
            tmrEnvio.Tick += (s, e) => { tmrEnvio.Stop(); BeginInvoke(new Action(ProcessarEnvio)); };
        }

        void FormMain_Load(object sender, EventArgs e)
        {
            string sIni = Path.Combine(Environment.CurrentDirectory, "kprnfeintegrador.ini"), sSecao = clsInvoicy.WS._sSecaoCfg + " Integrador";
            try
            {
                oIntegrador.enumTpIntegracao = clsEnum.ToEnumFromString<clsInvoicy.enumIntegracao>(osParams != null && osParams.Length > 0 ? osParams[0] : clsInvoicy.enumIntegracao.IntegradorInvoicySS.ToString());
                clsInvoicy._enumTipoIntegracao = oIntegrador.enumTpIntegracao;
                var ttDAD = new clsEnumStruct.TDadosINTInvoicy { sPathENV = Path.Combine(Environment.CurrentDirectory, "ENVIO"), sPathRES = Path.Combine(Environment.CurrentDirectory, "RESPOSTA"), sExibirDadosNFedeEnvio = "N" };
                Publicas.objINI.VarInis(sSecao, "Envio", ref ttDAD.sPathENV, sIni, "RW");
                Publicas.objINI.VarInis(sSecao, "Resposta", ref ttDAD.sPathRES, sIni, "RW");
                Publicas.objINI.VarInis(sSecao, "Exibir Dados NFe de Envio", ref ttDAD.sExibirDadosNFedeEnvio, sIni, "RW");
                Publicas.objINI.VarInis(sSecao, "Encoding", ref oIntegrador.EncodingFile, sIni, "RW");
                Directory.CreateDirectory(ttDAD.sPathENV);
                Directory.CreateDirectory(ttDAD.sPathRES);
                oIntegrador.ttDAD = ttDAD;
                DisplayLogTarefa("Integração " + oIntegrador.enumTpIntegracao + ", aguardando arquivos em " + ttDAD.sPathENV);
                tmrEnvio.Start();
            }
            catch (Exception ex)
            {
                DisplayLogTarefa("Erro: " + ex.Message);
            }
        }

        void ProcessarEnvio()
        {
            foreach (string sFile in Directory.GetFiles(oIntegrador.ttDAD.sPathENV))
            {
                if (IsDisposed) return;
                DisplayLogTarefa("Arquivo " + Path.GetFileName(sFile));
                try
                {
                    string sRet = oIntegrador.Processar(sFile);
                    DisplayLogTarefa(sRet == "" ? "      Concluído" : "      " + sRet);
                    File.Delete(sFile);
                }
                catch (Exception ex)
                {
                    DisplayLogTarefa("      Erro: " + ex.Message);
                }
            }
            if (!IsDisposed) tmrEnvio.Start();
        }

        void DisplayLogTarefa(string sTexto)
        {
            lstLog.Items.Add(DateTime.Now.ToString("HH:mm:ss") + " " + sTexto);
            lstLog.TopIndex = lstLog.Items.Count - 1;
            lstLog.Refresh();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tmrEnvio.Dispose();
            base.Dispose(disposing);
        }
    }
}
