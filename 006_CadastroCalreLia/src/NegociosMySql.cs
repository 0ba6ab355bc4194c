/*
 * Forwards SQL text to an AcessoMySql instance and returns its result unchanged. Any failure is
 * rethrown as a new Exception whose message includes the original message.
 */
using System;
using System.Data;

namespace CadastroCalreLia
{
    public class NegociosMySql
    {
        /// <summary>
        /// Each NegociosMySql instance creates its own AcessoMySql when it is constructed.
        /// </summary>
        AcessoMySql cn = new AcessoMySql();

        public System.Data.DataTable ExecutaSelect(string comandoSQL)
        {
            try
            {
                return     cn.ExecutarConsulta(comandoSQL);
            }
            catch (Exception erro)
            {
                // The original exception contributes only its Message text. No InnerException is
                // set, so its type and stack trace are not carried along.
                throw new Exception("Não foi possível executar comando. Detalhe: " + erro.Message);
            }
        }

        public int ExecutaComandoSQL(string comandoSQL)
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
