using System;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Tests.P073
{
    /// <summary>
    /// Plays a user through a screen opened with ShowDialog: every 100 ms the visible form on top goes
    /// to the current step, which returns true once it has acted (false while the screen still loads).
    /// A step that throws, or a run still open after 90 s, cancels every dialog and fails the test.
    /// The screens' awaits go on on this thread, as on the program's main thread: Mono's
    /// WindowsFormsSynchronizationContext posts through one control, made by the first thread that used it,
    /// and a control of this thread takes that role for the run.
    /// </summary>
    static class Passos
    {
        public static void Executar(Action chamada, params Func<Form, bool>[] aPassos)
        {
            int iPasso = 0, iTiques = 0;
            bool bOcupado = false;
            Exception oErro = null;
            SynchronizationContext oAnterior = SynchronizationContext.Current;
            FieldInfo oInvoke = typeof(WindowsFormsSynchronizationContext).GetField("invoke_control", BindingFlags.NonPublic | BindingFlags.Static);
            object oInvokeAnterior = oInvoke.GetValue(null);
            using (var oMarshal = new Control())
            using (var oTimer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                oMarshal.CreateControl();
                oInvoke.SetValue(null, oMarshal);
                SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
                oTimer.Tick += (s, e) =>
                {
                    iTiques++;
                    var lsAbertos = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
                    if (lsAbertos.Count == 0) return;
                    if (oErro == null && iTiques > 900) oErro = new TimeoutException("tempo esgotado em " + lsAbertos.Last().GetType().Name + ": " + lsAbertos.Last().Text + " " + Mensagem(lsAbertos.Last()));
                    if (oErro != null)
                    {
                        foreach (Form oForm in Enumerable.Reverse(lsAbertos)) if (oForm.Modal) oForm.DialogResult = DialogResult.Cancel;
                    }
                    else if (!bOcupado && iPasso < aPassos.Length)
                    {
                        bOcupado = true;
                        try { if (aPassos[iPasso](lsAbertos.Last())) iPasso++; }
                        catch (Exception ex) { oErro = ex; }
                        finally { bOcupado = false; }
                    }
                };
                oTimer.Start();
                try { chamada(); }
                finally
                {
                    SynchronizationContext.SetSynchronizationContext(oAnterior);
                    oInvoke.SetValue(null, oInvokeAnterior);
                }
            }
            if (oErro != null) throw new Exception("Passo " + (iPasso + 1) + ": " + oErro.Message, oErro);
            Assert.Equal(aPassos.Length, iPasso);
        }

        /// <summary>A step for a form of type T; acao returns false until the form is ready for it.</summary>
        public static Func<Form, bool> Em<T>(Func<T, bool> acao) where T : Form => f => f is T t && acao(t);

        /// <summary>Answers the message box showing sTexto with the button captioned sBotao.</summary>
        public static Func<Form, bool> Responde(string sTexto, string sBotao) => f =>
        {
            if (Mensagem(f) == null) return false;
            Assert.Equal(sTexto, Mensagem(f));
            f.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == sBotao).PerformClick();
            return true;
        };

        /// <summary>The text of a message box (Mono keeps it in the box's own field); null for any other form.</summary>
        public static string Mensagem(Form oForm) => (string)oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(oForm);

        public static T Controle<T>(Form oForm, string sNome) where T : Control => (T)oForm.Controls.Find(sNome, true)[0];

        /// <summary>The key as the control's KeyDown or KeyUp handlers see it, once the step has returned (a dialog it opens goes to the next step).</summary>
        public static void Tecla(Control oControle, Keys eTecla, string sEvento = "OnKeyDown")
        {
            oControle.BeginInvoke(new Action(() => typeof(Control).GetMethod(sEvento, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(oControle, new object[] { new KeyEventArgs(eTecla) })));
        }
    }
}
