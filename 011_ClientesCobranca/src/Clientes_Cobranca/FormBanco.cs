/*
 * Loads the current store's bank accounts into a combo box and lets the user either confirm a
 * choice (F12 or Enter) or leave with F9. On load it borrows the shared connection from
 * GenericCommand, requires it to be open, and fills dtBanco through the ADO helper. The outcome is
 * left in the public fields _bF9 and _sCodBanco.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Conexao;

namespace Clientes_Cobranca
{
    public partial class FormBanco : Form
    {
        /// <summary>
        /// Set to true only when the form is closed through F9.
        /// </summary>
        public bool _bF9 = false;
        /// <summary>
        /// Receives the selected COD_BANCO value, and stays "" unless F12 or Enter closes the form
        /// with a bound selection.
        /// </summary>
        public string _sCodBanco = "";
        private GenericCommand _oCommand = new GenericCommand();
        private Conexao.ADOSeven.GenericSql _oAdo = new Conexao.ADOSeven.GenericSql();
        private DataTable dtBanco = new DataTable();
        System.Exception            Excep   = new System.Exception();

        public FormBanco()
        {
            InitializeComponent();
        }

        private void FormBanco_Load(object sender, EventArgs e)
        {
            try
            {
                _oCommand.Connection = Conexao.GenericCommand.GenericConnection;
                // The query needs an already open connection; otherwise the exception aborts the
                // load.
                if ((_oCommand.Connection as System.Data.SqlClient.SqlConnection).State != ConnectionState.Open)
                {
                    throw new Exception("Sem Conexão com a Base de Dados !");
                }

                _oCommand.CommandText = CommandCobranca.SelectBancoConta2(Almevik.ProPublicas.sCodLoja);
                _oAdo.GenericReadSql(ref dtBanco, _oCommand, "Banco", ref Excep, true);
                // With no rows the combo stays unbound, so F12 finds no SelectedValue and shows
                // the warning.
                if (dtBanco.Rows.Count > 0)
                {

                    // Display and value members are set before DataSource, so SelectedValue yields
                    // COD_BANCO rather than the DataRowView.
                    this.BancocomboBox.DisplayMember = "DSC_BANCO";
                    this.BancocomboBox.ValueMember = "COD_BANCO";
                    this.BancocomboBox.DataSource = dtBanco;
                }

            }
            catch (Exception m)
            {
                throw m;
            }

        }

        private void F9Button_Click(object sender, EventArgs e)
        {
            if (F9Button.Enabled)
            {
                // Disabling the button guards against re-entry from repeated presses while the
                // form is closing.
                F9Button.Enabled = false;
                _bF9 = true;
                Close();
                F9Button.Enabled = true;
            }
        }

        private void F12Button_Click(object sender, EventArgs e)
        {
            try
            {
                if (F12Button.Enabled)
                {
                    F12Button.Enabled = false;
                    // Both a non-empty text and a bound selection are required.
                    if (BancocomboBox.Text != "" && BancocomboBox.SelectedValue != null)
                    {
                        _sCodBanco = BancocomboBox.SelectedValue.ToString();
                        Close();
                    }
                    else
                    {
                        MessageBox.Show(this, "Selecione um Banco!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    F12Button.Enabled = true;
                }
            }
            catch (Exception)
            {
                
                throw;
            }
        }

        private void FormBanco_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // KeyPreview makes the form see keys first; KeyData includes modifiers, so
                // Shift+F9 becomes "F9, Shift" and matches no case.
                Keys tecla = e.KeyData;
                string sTecla = tecla.ToString();

                switch (sTecla)
                {
                    case "F9":
                        F9Button_Click(sender, new EventArgs());
                        break;
                    case "F12":
                        F12Button_Click(sender, new EventArgs());
                        break;
                }
            }
            catch (Exception)
            {
                
                throw;
            }
        }

        private void BancocomboBox_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Enter with blank text is ignored.
                if (e.KeyData == new KeyEventArgs(Keys.Enter).KeyData && BancocomboBox.Text.Trim() != "")
                {
                    F12Button_Click(sender, new EventArgs());
                }
            }
            catch (Exception)
            {
                
                throw;
            }
        }
     



    }
}
