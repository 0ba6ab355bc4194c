/*
 * Works like the MySQL class beside it, against SQL Server: each call builds a new SqlConnection
 * from the four BaseDadosBIG values, runs one SQL text and disposes everything before returning.
 * ExecultaConsulta returns the rows read as a DataTable, and ExecutarManipulacao returns the
 * affected-row count.
 */
using System.Data;
using System.Data.SqlClient;

namespace CadastroCalreLia
{
    /// <summary>
    /// Runs SQL on the SQL Server database named in BaseDadosBIG.
    /// </summary>
    public class AcessoSQLServer
    {
        private SqlConnection CriarConexao()
        {
            SqlConnectionStringBuilder csb = new SqlConnectionStringBuilder();
            csb.DataSource = BaseDadosBIG.IP;
            csb.InitialCatalog = BaseDadosBIG.nomeBase;
            csb.UserID = BaseDadosBIG.usuario;
            csb.Password = BaseDadosBIG.senha;
            return new SqlConnection(csb.ConnectionString);
        }

        public DataTable ExecultaConsulta(string comandoSQL)
        {
            using (SqlConnection cn = CriarConexao())
            using (SqlDataAdapter da = new SqlDataAdapter(comandoSQL, cn))
            {
                DataTable dt = new DataTable();
                // The adapter opens and closes the connection around Fill, so the returned table
                // holds its rows without any open connection.
                da.Fill(dt);
                return dt;
            }
        }

        public int ExecutarManipulacao(string comandoSQL)
        {
            using (SqlConnection cn = CriarConexao())
            using (SqlCommand cmd = new SqlCommand(comandoSQL, cn))
            {
                // ExecuteNonQuery needs an open connection, so Open must come first; for
                // statements that change no rows the count is 0.
                cn.Open();
                return cmd.ExecuteNonQuery();
            }
        }
    }
}
