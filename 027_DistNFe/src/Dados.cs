/*
 * Runs raw SQL text against PostgreSQL using the connection string in ConexaoDB.conexao. Each call
 * opens its own connection, runs one command with a two-minute timeout, and closes it in finally,
 * so nothing is shared between calls. ExecutaComando returns the affected row count and
 * ExecutaSelect returns the result rows as a DataTable.
 */
using System;
using System.Data;
using Npgsql;

namespace DistNFe
{
    public class Dados
    {

        /// <summary>
        /// The connection comes back unopened; each caller opens it and closes it itself.
        /// </summary>
        private NpgsqlConnection AbreConexao()
        {
            //Retorna uma conexão client PostgreSQL.
            return new NpgsqlConnection(ConexaoDB.conexao);
        }

        public int ExecutaComando(string query)
        {
            NpgsqlConnection conn = AbreConexao();
            try
            {
                conn.Open();
                NpgsqlCommand comando = conn.CreateCommand();
                comando.CommandType = CommandType.Text;
                comando.CommandText = query;
                comando.CommandTimeout = 120;//120 segundos, 2 minutos.
                return comando.ExecuteNonQuery();
            }
            catch (Exception e)
            {
                // Callers receive a plain Exception carrying only the original message, not the
                // original exception type.
                throw new Exception(e.Message);
            }
            finally
            {
                conn.Close();
            }
        }

        public DataTable ExecutaSelect(string query)
        {
            NpgsqlConnection conn = AbreConexao();
            try
            {
                conn.Open();
                NpgsqlCommand comando = conn.CreateCommand();
                comando.CommandType = CommandType.Text;
                comando.CommandText = query;
                comando.CommandTimeout = 120; //120 segundos, 2 minutos.
                NpgsqlDataAdapter adapter = new NpgsqlDataAdapter(comando);
                DataTable dt = new DataTable();
                // Fill loads every result row into memory, so the table stays usable after the
                // connection is closed.
                adapter.Fill(dt);
                return dt;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
            finally
            {
                conn.Close();
            }
        }

    }
}
