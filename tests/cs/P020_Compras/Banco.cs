using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using Auxiliares;
using Conexao;
using Xunit;

namespace Tests.P020
{
    /// <summary>
    /// Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port with its own data
    /// folder, builds the program's structure through Util.VerificaBanco as a first start does, and
    /// opens the program's connection through GenericConnect.
    /// </summary>
    public sealed class Banco : IDisposable
    {
        public readonly SqlConnection Conexao;
        private readonly string sPasta = Path.Combine(Path.GetTempPath(), "sqlstandin_" + Guid.NewGuid().ToString("N"));
        private readonly Process oProcesso;

        public Banco()
        {
            var oLivre = new TcpListener(IPAddress.Loopback, 0);
            oLivre.Start();
            int iPorta = ((IPEndPoint)oLivre.LocalEndpoint).Port;
            oLivre.Stop();
            Directory.CreateDirectory(sPasta);

            string sDll = null;
            for (var oDir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); oDir != null && sDll == null; oDir = oDir.Parent)
            {
                string s = Path.Combine(oDir.FullName, "stubs", "SqlServer", "bin", "SqlServer.dll");
                if (File.Exists(s)) sDll = s;
            }
            Assert.NotNull(sDll);
            oProcesso = Process.Start(new ProcessStartInfo("dotnet", "\"" + sDll + "\" " + iPorta + " \"" + sPasta + "\"")
            { UseShellExecute = false, RedirectStandardOutput = true });
            Assert.Contains("listening", oProcesso.StandardOutput.ReadLine());

            var oDados = new Util.Server { sIP = "127.0.0.1," + iPorta, sPorta = iPorta.ToString(), sUser = "sa", sPWD = "senha", sBD = "LOJA", iTimer = 60 };
            // Built as at a first start: no company row yet (Script.Reducao reads its UF), whatever an earlier test left.
            var drEmpresa = Auxiliares.Publicas.drEmpresa;
            Auxiliares.Publicas.drEmpresa = null;
            Assert.True(Util.VerificaBanco(null, oDados, Auxiliar.TipoConexao.Local, true, "", "N", ""));
            Auxiliares.Publicas.drEmpresa = drEmpresa;
            object oCn = null;
            Assert.True(new ADOSeven.GenericSql().GenericConnect(ref oCn, "127.0.0.1," + iPorta, iPorta, "sa", "senha", "LOJA", 30, false));
            Conexao = (SqlConnection)oCn;
        }

        public void Dispose()
        {
            Conexao.Dispose();
            SqlConnection.ClearAllPools();
            try
            {
                oProcesso.Kill();
                oProcesso.WaitForExit(5000);
            }
            catch (InvalidOperationException) { }
            try { Directory.Delete(sPasta, true); } catch (IOException) { }
        }
    }
}
