/*
 * Opens a connection, loads the registered ERP integrations and shows them in a modal
 * configuration form that is given the same connection. The connection is closed once the form is
 * dismissed, the connect fails or an error is thrown. The class also fills default configuration
 * data for a chosen ERP partner.
 */
using Auxiliares;
using clsIntegracoes.Forms;
using IntegracaoERP.Conexao;
using Nexus;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace IntegracaoERP.Configuracao
{
    public class Configuracao
    {
        /// <summary>
        /// One connection shared with the form. It is created once per instance and reused by each
        /// ConfigurarIntegracaoERP call.
        /// </summary>
        clsConexao oConexao = null;

        public Configuracao() {
            oConexao = new clsConexao();
        }

        public async Task ConfigurarIntegracaoERP(Form wTela, Auxiliar.TipoConexao enumTipoConexao) {
            try
            {
                // If Conectar returns false, no form is shown, but the finally still calls
                // DesConectar.
                bool bConectou = await oConexao.Conectar(wTela, enumTipoConexao);
                if (bConectou)
                {
                    List<IntegracoesCadastradas> oIntegracoesCadastradas = oConexao.GetIntegracoesERP();
                    FormConfigIntegracoesERP oFormConfigIntegracoesERP = new FormConfigIntegracoesERP();
                    oFormConfigIntegracoesERP._oIntegracoesCadastradas = oIntegracoesCadastradas;
                    oFormConfigIntegracoesERP._oConexao = oConexao;
                    // ShowDialog blocks until the form closes, so the form can use oConexao before
                    // the finally disconnects it.
                    oFormConfigIntegracoesERP.ShowDialog(wTela);
                }
            }
            catch (Exception)
            {
                throw;
            }
            finally {
                oConexao.DesConectar();
            }
        }

        #region Metodos Auxiliares

        /// <summary>
        /// oDadosERP is replaced only when enumERP is Nexus; for any other value it keeps what the
        /// caller passed in.
        /// </summary>
        public void DadosConfiguracaoDefault(Publicas.enumERPParceiros enumERP, ref IntegracoesCadastradas oDadosERP) {
            IInterface oobjInterface = null;
            try
            {
                switch (enumERP)
                {
                    case Publicas.enumERPParceiros.Nexus:
                        oobjInterface = new clsNexus(null, null, "");
                        break;
                    default:
                        break;
                }
                if (oobjInterface != null) 
                    oDadosERP = oobjInterface.DadosConfiguracaoDefault();
            }
            catch (Exception)
            {
                throw;
            }
            finally {
                if (oobjInterface != null)
                    oobjInterface = null;
            }
        }
        #endregion
    }
}
