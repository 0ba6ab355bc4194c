/*
 * Forwards SQL text to an AcessoSQLServer instance and returns its result unchanged. Any failure
 * is rethrown as a new Exception carrying the original message in its text.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace CadastroCalreLia
{
    public class NegociosSQLServer
    {
        /// <summary>
        /// Created once per NegociosSQLServer instance and reused by both methods.
        /// </summary>
        AcessoSQLServer cn = new AcessoSQLServer();

        public System.Data.DataTable ExecutaSelect(string comandoSQL)
        {
            try
            {
                return     cn.ExecultaConsulta(comandoSQL);
            }
            catch (Exception erro)
            {
                throw new Exception("Não foi possível executar comando. Detalhe: " + erro.Message);
            }
        }

        /// <summary>
        /// Returns whatever count AcessoSQLServer.ExecutarManipulacao reports. Errors are wrapped
        /// the same way as in ExecutaSelect, but with a different prefix.
        /// </summary>
        public int ExecultaComandoSQL(string comandoSQL)
        {
            try
            {
                return cn.ExecutarManipulacao(comandoSQL);
            }
            catch (Exception erro)
            {
                throw new Exception("Não foi possível executar comando SQL. Detalhe: " + erro.Message);
            }

        }

    }
}
