using System;
using System.Data.SqlClient;
using System.IO;
using Auxiliares;
using Tests.P020;

namespace Tests.P066
{
    /// <summary>
    /// A working folder as the program finds it: Dados.cfg, ciphered as the program writes it,
    /// pointing at the stand-in's LOJA database (or at iPorta) with the store code, and online.ini
    /// without the server ping. Removed on Dispose.
    /// </summary>
    public sealed class Pasta : IDisposable
    {
        public readonly string Caminho = Path.Combine(Path.GetTempPath(), "programa_" + Guid.NewGuid().ToString("N"));

        public Pasta(Banco oBanco, string sLoja, int iPorta = 0)
        {
            if (iPorta == 0) iPorta = int.Parse(oBanco.Conexao.DataSource.Split(',')[1]);
            Directory.CreateDirectory(Caminho);
            string[] aDados = { "IP=" + Cifra("127.0.0.1," + iPorta), "Porta=" + Cifra(iPorta.ToString()), "Banco=" + Cifra("LOJA"), "User=" + Cifra("sa"), "Senha=" + Cifra("senha") };
            File.WriteAllText(Path.Combine(Caminho, "Dados.cfg"), "[IXROVEL]\r\n" + string.Join("\r\n", aDados) + "\r\n[Online]\r\n" + string.Join("\r\n", aDados) + "\r\n[Contrato]\r\nLoja=" + sLoja + "\r\n");
            File.WriteAllText(Path.Combine(Caminho, "online.ini"), "[PING]\r\nVerifica=N\r\n");
        }

        static string Cifra(string sTexto) => Publicas.objAUX.Cript(sTexto, 'X');

        /// <summary>Runs a statement on the stand-in with its parameters given as name, value pairs.</summary>
        public static void Executar(SqlConnection oCn, string sSql, params object[] aParametros)
        {
            using (var oCmd = new SqlCommand(sSql, oCn))
            {
                for (int i = 0; i < aParametros.Length; i += 2) oCmd.Parameters.AddWithValue((string)aParametros[i], aParametros[i + 1]);
                oCmd.ExecuteNonQuery();
            }
        }

        public void Dispose()
        {
            try { Directory.Delete(Caminho, true); } catch (IOException) { }
        }
    }
}
