/*
 * Lists the orders that SelectVendasParaRastreioRetirada returns for this store and platform code
 * in a read-only grid with single-row selection. The user then sends tracking or delivery for the
 * selected row. Carregar runs on Load and again after each action the platform took. Executar
 * copies the row's columns into a DadosPedido and hands it to clsNAPP.ExecutarFuncao along with
 * the form's facade and entry. Both oAtivo and oeCommerce must be assigned before the form is
 * shown.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Almevik;
using Auxiliares;
using clseCommerce.Classes;

namespace clseCommerce.Forms
{
    /// <summary>
    /// The platform's paid orders not yet delivered (clsComandos.SelectVendasParaRastreioRetirada): F5 sends
    /// an order's tracking data, F6 its delivery, through the platform's class.
    /// </summary>
    public class FormRastreioEntrega : Form
    {
        /// <summary>
        /// Carregar reads its Codigo on Load, so a null here throws when the form opens.
        /// </summary>
        public eCommerce.eCommerceAtivos oAtivo;
        public eCommerce oeCommerce;
        private readonly DataGridView dgvPedidos = new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false };

        public FormRastreioEntrega()
        {
            Text = "Rastreio/Entrega";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new System.Drawing.Size(760, 400);
            // KeyPreview lets the form see F5, F6 and F9 before the focused grid handles them.
            KeyPreview = true;
            FlowLayoutPanel pnlBotoes = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36 };
            Button btnRastreio = new Button { Text = "F5 - Rastreio", Width = 120 };
            Button btnEntrega = new Button { Text = "F6 - Entrega", Width = 120 };
            Button btnSair = new Button { Text = "F9 - Sair", Width = 120 };
            btnRastreio.Click += delegate { Executar("0"); };
            btnEntrega.Click += delegate { Executar("1"); };
            btnSair.Click += delegate { Close(); };
            pnlBotoes.Controls.AddRange(new Control[] { btnRastreio, btnEntrega, btnSair });
            Controls.Add(dgvPedidos);
            Controls.Add(pnlBotoes);
            KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.F5) Executar("0");
                else if (e.KeyCode == Keys.F6) Executar("1");
                else if (e.KeyCode == Keys.F9) Close();
            };
            // Reading is deferred to Load, by which time the caller has set oAtivo.
            Load += delegate { Carregar(); };
        }

        private void Carregar()
        {
            DataTable dtPedidos = null;
            Exception oErro = null;
            // The command object is shared through clsPublicas, so any earlier query's parameters
            // are cleared before these are added.
            clsPublicas._oComandoLocal.Parameters.Clear();
            clsPublicas._oComandoLocal.CommandText = clsComandos.SelectVendasParaRastreioRetirada();
            clsPublicas._oComandoLocal.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja);
            clsPublicas._oComandoLocal.Parameters.AddWithValue("@codecommerce", oAtivo.Codigo);
            clsPublicas._oAdoLocal.GenericReadSql(ref dtPedidos, clsPublicas._oComandoLocal, "TB_ECOMC", ref oErro, true);
            // After an error the message is shown, yet the grid still gets whatever table came
            // back. That may be null, which empties the grid.
            if (oErro != null)
                MessageBox.Show(this, oErro.Message, "Rastreio/Entrega", MessageBoxButtons.OK, MessageBoxIcon.Error);
            dgvPedidos.DataSource = dtPedidos;
        }

        /// <summary>"0" tracking, "1" delivery of the selected order; the list is read again when the platform took it.</summary>
        private void Executar(string sFuncao)
        {
            // With no row selected, for example on an empty grid, nothing is sent.
            if (dgvPedidos.CurrentRow == null)
                return;
            // The bound item is the table's row view. The DateTime cast below needs dta_orcamento
            // to hold a date, and a null there throws.
            DataRowView drPedido = (DataRowView)dgvPedidos.CurrentRow.DataBoundItem;
            eCommerce.DadosPedido oDadosPedido = new eCommerce.DadosPedido
            {
                DtOrcamento = Publicas.objDATA.DToST((DateTime)drPedido["dta_orcamento"]),
                NroOrcamento = drPedido["nro_orcamento"].ToString(),
                nroeCommerce = drPedido["nro_ecommerce"].ToString(),
                idePedido = drPedido["ide_pedido"].ToString(),
                codecommerce = drPedido["cod_ecommerce"].ToString(),
                ideTransportadora = drPedido["ide_transportadora"].ToString(),
                TransportadoraNome = drPedido["dsc_transportadora"].ToString(),
                CodigoRastreio = drPedido["nro_track"].ToString()
            };
            // The order goes to clsNAPP.ExecutarFuncao with this form's facade and entry. A null
            // return leaves the grid as it is; any other value reloads it.
            object oRetorno = new clsNAPP { oeComm = oeCommerce, oDadoseCommerce = oAtivo }.ExecutarFuncao(sFuncao, oDadosPedido);
            if (oRetorno != null)
                Carregar();
        }
    }
}
