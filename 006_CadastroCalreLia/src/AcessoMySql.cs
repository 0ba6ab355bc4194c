/*
 * Opens a fresh MySQL connection on every call, built from the server, database, user and password
 * held in BaseDadosBIG. It runs one SQL text and disposes the connection and the adapter or
 * command before returning. ExecutarConsulta gives back the rows as a DataTable, and
 * ExecutarManipulacao gives back the number of rows the statement affected.
 */
using System.Data;
using MySql.Data.MySqlClient;

namespace CadastroCalreLia
{
    /// <summary>
    /// Runs SQL on the MySQL database named in BaseDadosBIG.
    /// </summary>
    public class AcessoMySql
    {
        private MySqlConnection CriarConexao()
        {
            MySqlConnectionStringBuilder csb = new MySqlConnectionStringBuilder();
            csb.Server = BaseDadosBIG.IP;
            csb.Database = BaseDadosBIG.nomeBase;
            csb.UserID = BaseDadosBIG.usuario;
            csb.Password = BaseDadosBIG.senha;
            return new MySqlConnection(csb.ConnectionString);
        }

        public DataTable ExecutarConsulta(string comandoSQL)
        {
            using (MySqlConnection cn = CriarConexao())
            using (MySqlDataAdapter da = new MySqlDataAdapter(comandoSQL, cn))
            {
                DataTable dt = new DataTable();
                // Fill opens the closed connection itself and closes it again, so no Open is
                // called here; the filled table stays usable after the using blocks dispose the
                // connection.
                da.Fill(dt);
                return dt;
            }
        }

        public int ExecutarManipulacao(string comandoSQL)
        {
            using (MySqlConnection cn = CriarConexao())
            using (MySqlCommand cmd = new MySqlCommand(comandoSQL, cn))
            {
                // The command does not open the connection for itself, unlike the adapter; the end
                // of the using block closes it again.
                cn.Open();
                return cmd.ExecuteNonQuery();
            }
        }
    }
}
