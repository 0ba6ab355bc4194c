/*
 * Lets one user's fingerprints be managed through an iDBio object: ten finger slots, numbered 0 to
 * 9, are listed, with an icon marking which ones are registered. The caller must set _oClass,
 * _sIdUser and _oIde before the form loads. Load turns the posdedo values in _oIde into the list's
 * icon states. Keyboard and double-click handlers then call include, delete, verify or delete-all
 * routines on the iDBio object. Each routine builds a record id by appending the slot index to the
 * user id, shows the outcome in the bottom label and then restores the shortcut hint.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using System.Threading;
using Digitalizador;

namespace clsControliD
{
    public partial class FormDigitais : Form
    {
        /// <summary>
        /// Must hold an iDBio instance before Load runs, otherwise the form reports the error and
        /// closes; every action casts it to iDBio.
        /// </summary>
        public object _oClass;
        /// <summary>
        /// Shortcut hint shown in the label whenever an action ends; built in the constructor.
        /// </summary>
        private string sShortKeys = "";
        /// <summary>
        /// Registered fingers of the user; Load reads posdedo from each entry, and
        /// IncluirId/ExcluirId receive this list by ref to update it.
        /// </summary>
        public List<iDBio.IdentifyRet> _oIde = new List<iDBio.IdentifyRet>();
        /// <summary>
        /// User id as text; finger ids are this text followed by the slot index, e.g. "57" and slot
        /// 3 give 573.
        /// </summary>
        public string _sIdUser = "";


        #region

        public FormDigitais()
        {
            this.InitializeComponent();

            // Overrides the designer's item height of 14 so each row can fit its icon.
            listBoxDedos.ItemHeight = 26;
            listBoxDedos.ImageList = this.imageList;

            // Keeps the message label 8 pixels above the bottom edge of the list, using the list's
            // size after the item height change.
            labelDisplay.Top = this.listBoxDedos.Top + this.listBoxDedos.Height - this.labelDisplay.Height - 8;

            string temp = "";

            // The delete-all shortcut appears in the label hint and the tooltip only for
            // administrators; the key handler checks the same flag.
            if (clsPublicas._Admin == true)
            {
                sShortKeys = "[CTRL+DEL] Apaga Todas Digitais";
                temp = "[CTRL+DEL]\tApaga Todas Digitais\n";
            }
            sShortKeys += (sShortKeys != "" ? " / " : "") + "[CTRL+V] Verifica Digital / [DEL] Apaga Digital / [ENTER] Inclui Digital";

            temp += "[CTRL+V]\tVerifica Digital (Selecionada)\n" +
                       "[DEL]\t\tApaga Digital (Selecionada)\n" +
                       "[ENTER]   \tIncluir Digital";

            // Keeps the multi-line help tooltip visible for 10 seconds.
            this.toolTipHelp.AutoPopDelay = 10000;
            this.toolTipHelp.SetToolTip(this.listBoxDedos, temp);
        }

        #endregion

        #region Eventos do Form

        private void FormDigitais_Load(object sender,
                                       EventArgs e)
        {
            long[] vDedosUser = null;

            // Precondition check: without an iDBio object there is nothing to operate on, so the
            // form closes right away.
            if (this._oClass == null || !(this._oClass is iDBio))
            {
                MessageBox.Show("Classe Nao Definida !");
                this.Close();
                return;
            }
            ((iDBio)this._oClass).Status += new iDBio.EventoStatus(this.onStatus);

            // Without a user id no finger id can be built, so the form closes.
            if (string.IsNullOrEmpty(_sIdUser))
            {
                MessageBox.Show("Usuario Nao Identificado !");
                this.Close();
                return;
            }
            this.listBoxDedos.Items.Clear();

            this.ReceberMensagem("");

            // Lets the form see key presses before the focused control does.
            this.KeyPreview = true;
            this.ReceberMensagem(sShortKeys);

            // Collects the finger positions into an array that grows one element per entry; if
            // _oIde is empty, the array stays null and every slot is shown as not registered.
            if (_oIde != null)
            {
                foreach (var item in _oIde)
                {
                    Array.Resize(ref vDedosUser, (vDedosUser == null ? 1 : vDedosUser.Length + 1));
                    vDedosUser[vDedosUser.Length - 1] = item.posdedo;
                }
            }
            // Adds exactly ten rows; row index equals finger position, which the id building in
            // the actions relies on. Icon 1 means registered and icon 0 means not registered.
            for (int iConta = 0; iConta < 10; iConta++)
            {
                if (vDedosUser != null && Array.Exists(vDedosUser, item => item == iConta))
                {
                    listBoxDedos.Items.Add(new GListBoxItem(iConta.ToString().PadLeft(2, ' '), 1));
                }
                else
                {
                    listBoxDedos.Items.Add(new GListBoxItem(iConta.ToString().PadLeft(2, ' ') + " - Não Registrado", 0));
                }
            }
            if (this.listBoxDedos.Items.Count > 0)
            {
                this.listBoxDedos.SelectedIndex = 0;
            }
        }

        #endregion

        #region Eventos do Controle


        private void listBoxDedos_DoubleClick(object sender,
                                              EventArgs e)
        {
            // Double-click, and Enter through the key handler, registers the selected finger.
            if (listBoxDedos.SelectedIndex >= 0)
            {
                this.IncluirIde();
            }
        }

        #endregion

        private void DeletarAll()
        {
            // Two confirmations, each defaulting to No; the second is only asked if the first was
            // answered Yes, so a No to either leaves _result as No.
            DialogResult _result = System.Windows.Forms.MessageBox.Show(this, "Excluir TODAS as Digitais Cadastradas de\nTodos os Usuários ?", "Atenção",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            if (_result == DialogResult.Yes)
            {
                _result = System.Windows.Forms.MessageBox.Show(this, "As Digitais de Todos os Usuários Serão Excluídas.\nConfirma Mesmo Assim ?", "Atenção",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            }
            if (_result == DialogResult.Yes)
            {
                bool result = ((iDBio)_oClass).Excluir('N');
                if (result == true)
                {
                    this.ReceberMensagem("Digitais Excluídas !");
                    // Pauses so the success text is visible before the form closes.
                    Thread.Sleep(1000);
                    Application.DoEvents();
                    this.Close();
                }
            }
            this.ReceberMensagem(sShortKeys);
        }

        private void DeletarIde()
        {
            if (this.listBoxDedos.SelectedIndex >= 0)
            {
                GListBoxItem gItem = (GListBoxItem)this.listBoxDedos.Items[listBoxDedos.SelectedIndex];
                // Deletion is only offered for a slot marked registered.
                if (gItem.ImageIndex == 1)
                {
                    long lId = -1;

                    long.TryParse(_sIdUser + this.listBoxDedos.SelectedIndex.ToString(), out lId);
                    DialogResult _result = System.Windows.Forms.MessageBox.Show(this, "Excluir Digital", "Atenção",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                    if (_result == DialogResult.Yes)
                    {
                        if (((iDBio)_oClass).ExcluirId(lId, ref this._oIde))
                        {
                            // On success, the row switches back to the not-registered icon and
                            // gets the suffix that IncluirIde later strips off.
                            gItem.ImageIndex = 0;
                            gItem.Text += " - Não Registrado";
                            this.listBoxDedos.Refresh();
                            Application.DoEvents();
                        }
                    }
                }
            }
            this.ReceberMensagem(this.sShortKeys);
        }

        private void IdentificarIde()
        {
            long lId = -1;
            if (this.listBoxDedos.SelectedIndex >= 0)
            {
                GListBoxItem gItem = (GListBoxItem)this.listBoxDedos.Items[listBoxDedos.SelectedIndex];
                long lDedo = -1;
                // Builds the id of the selected finger and asks the device to verify it; lId
                // returns whatever id the device matched, or stays -1.
                long.TryParse(_sIdUser + this.listBoxDedos.SelectedIndex.ToString(), out lDedo);
                if (((iDBio)_oClass).IdentificarId(lDedo, ref lId))
                {
                    if (!string.IsNullOrEmpty(((iDBio)_oClass).MsgErro))
                    {
                        this.ReceberMensagem(((iDBio)_oClass).MsgErro);
                        Thread.Sleep(1000);
                    }
                    // If an id was matched, offers to delete that record, passing a null list
                    // instead of this._oIde.
                    if (lId != -1)
                    {
                        DialogResult _result = System.Windows.Forms.MessageBox.Show(this, "Deseja Excluir Digital ID: " + lId.ToString(), "Atenção",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
                        if (_result == DialogResult.Yes)
                        {
                            List<iDBio.IdentifyRet> _Ide = null;
                            if (((iDBio)_oClass).ExcluirId(lId, ref _Ide))
                            {
                                this.ReceberMensagem("ID " + lId.ToString() + ", Excluído !");
                                Thread.Sleep(1000);
                                Application.DoEvents();
                            }
                        }
                    }
                }
                else
                {
                    // Verification failed: shows the status code and the error text for 1.5
                    // seconds.
                    this.ReceberMensagem("(" + ((iDBio)_oClass).CdStatus + ") \n" + ((iDBio)_oClass).MsgErro);
                    Thread.Sleep(1500);
                }
            }
            this.ReceberMensagem(sShortKeys);
        }

        private void IncluirIde()
        {
            if (this.listBoxDedos.SelectedIndex >= 0)
            {
                GListBoxItem gItem = (GListBoxItem)this.listBoxDedos.Items[listBoxDedos.SelectedIndex];
                // Only a slot with the not-registered icon can be enrolled; otherwise a warning is
                // shown.
                if (gItem.ImageIndex == 0)
                {
                    long lId = -1;
                    long.TryParse(_sIdUser + this.listBoxDedos.SelectedIndex.ToString(), out lId);
                    if (((iDBio)_oClass).IncluirId(lId, ref this._oIde))
                    {
                        // Drops the suffix: " 3 - Não Registrado" splits at '-' into " 3 ", which
                        // is trimmed to "3" and padded back to " 3".
                        string[] _Linha = gItem.Text.Split('-');

                        gItem.ImageIndex = 1;
                        gItem.Text = _Linha.First().Trim().PadLeft(2, ' ');
                        this.listBoxDedos.Refresh();
                        Application.DoEvents();
                    }
                    else
                    {
                        this.ReceberMensagem(((iDBio)_oClass).CdStatus + "\n" + ((iDBio)_oClass).MsgErro);
                        Thread.Sleep(1500);
                    }
                }
                else
                {
                    this.ReceberMensagem("Digital Já Cadastrada !");
                    Thread.Sleep(1500);
                }
            }
            this.ReceberMensagem(sShortKeys);
        }

        private void listBoxDedos_KeyDown(object sender,
                                          KeyEventArgs e)
        {
            // Keys without modifiers are Delete (delete the selected finger) and Enter (enroll).
            // With Ctrl they are Delete (all fingers, admin only) and V (verify).
            if (e.Modifiers == 0)
            {
                switch (e.KeyCode)
                {
                    case Keys.Delete:
                        this.DeletarIde();
                        break;
                    case Keys.Enter:
                        this.listBoxDedos_DoubleClick(sender, new EventArgs());
                        break;
                }
            }
            else if (e.Modifiers == System.Windows.Forms.Keys.Control)
            {
                switch (e.KeyCode)
                {
                    case Keys.Delete:
                        if (clsPublicas._Admin == true)
                        {
                            this.DeletarAll();
                        }
                        break;
                    case Keys.V:
                        this.IdentificarIde();
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Used by ReceberMensagem to call itself again on the UI thread.
        /// </summary>
        private delegate void ReceberMensagemCallback(string msg);

        private class thriDBio
        {
        }

        /// <summary>
        /// Handler for the iDBio Status event, which Load subscribes to; it routes device status
        /// text to the label.
        /// </summary>
        private void onStatus(object source,
                              string status)
        {
            this.ReceberMensagem(status);
        }

        /// <summary>
        /// Safe to call from any thread: when called off the UI thread, the call is re-run on the
        /// UI thread through Invoke, and exceptions from Invoke are ignored.
        /// </summary>
        private void ReceberMensagem(string sMsg)
        {
            if (this.InvokeRequired)
            {
                ReceberMensagemCallback receberMensagemCallback = new ReceberMensagemCallback(this.ReceberMensagem);
                try
                {
                    this.Invoke(receberMensagemCallback, new object[] { sMsg });
                    return;
                }
                catch (Exception)
                {
                    return;
                }
            }
            this.labelDisplay.Text = sMsg;
            // Pumps messages so the label repaints before the callers block the UI thread with
            // Thread.Sleep.
            Application.DoEvents();
        }
    }
}
