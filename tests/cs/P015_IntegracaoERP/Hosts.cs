/*
 * Starts the two databases the integration tests share, each on a free loopback port, inside a
 * temporary folder. The partner's PostgreSQL is created with initdb, started with pg_ctl and
 * filled with its schema and tables. The store's SQL Server is a separate process whose structure
 * is built by Conexao.Util.VerificaBanco; then dados.cfg is written. The constructor runs these
 * steps in order, and a failure in any of them tears down what was already started. Pg, LerPg, Sql
 * and LerSql open a connection for each call. Dispose kills the server, stops PostgreSQL and
 * deletes the files.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Auxiliares;
using Npgsql;
using Xunit;

namespace Tests.P015
{
    /// <summary>
    /// The two databases the integration joins, on loopback ports of their own: the store's SQL
    /// Server (the stand-in of stubs/SqlServer, its structure built by the program's own
    /// Util.VerificaBanco) and the partner ERP's PostgreSQL (the machine's server, started in a
    /// folder of its own, holding the partner's tables). dados.cfg in the working folder points the
    /// store side at the stand-in, as the program reads it.
    /// </summary>
    public sealed class Hosts : IDisposable
    {
        /// <summary>
        /// The store database's name, also written as the contract's Loja in dados.cfg.
        /// </summary>
        public const string Loja = "LOJA";
        public const string Schema = "sysemp";
        /// <summary>
        /// Both are chosen once, at construction, by PortaLivre.
        /// </summary>
        public readonly int PortaSql, PortaPg;
        /// <summary>
        /// Holds the PostgreSQL data, its log and socket, and the SQL Server's data folder, all
        /// deleted in Dispose.
        /// </summary>
        readonly string sPasta;
        readonly Process oSql;
        readonly string sPgBin, sPgDados;
        /// <summary>
        /// True when running as root. PostgreSQL commands are then run as the postgres user.
        /// </summary>
        readonly bool bRoot;
        public readonly string sCfg = Path.Combine(Environment.CurrentDirectory, "dados.cfg");

        /// <summary>
        /// Binding port 0 lets the OS pick a free port. It is read, then released for the server to
        /// take.
        /// </summary>
        static int PortaLivre()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int p = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return p;
        }

        /// <summary>
        /// Walks up from the test binaries' folder until one holds Sistema.sln. Reaching the top
        /// without one fails the assert.
        /// </summary>
        static string Raiz()
        {
            var d = AppDomain.CurrentDomain.BaseDirectory;
            while (d != null && !File.Exists(Path.Combine(d, "Sistema.sln"))) d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar));
            Assert.NotNull(d);
            return d;
        }

        /// <summary>
        /// Blocks until the process exits and returns its exit code. The callers assert 0.
        /// </summary>
        static int Executar(string sArquivo, string sArgs, bool bComoPostgres)
        {
            // As root, runuser -u postgres -- runs the program as the postgres user, because the
            // server refuses to run as root.
            var p = bComoPostgres
                ? Process.Start(new ProcessStartInfo("runuser", "-u postgres -- " + sArquivo + " " + sArgs) { UseShellExecute = false })
                : Process.Start(new ProcessStartInfo(sArquivo, sArgs) { UseShellExecute = false });
            p.WaitForExit();
            return p.ExitCode;
        }

        /// <summary>
        /// geteuid returns the effective user id, and 0 means root.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("libc")]
        static extern uint geteuid();

        public Hosts()
        {
            // A GUID in the name gives each fixture its own folder.
            sPasta = Path.Combine(Path.GetTempPath(), "p015_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sPasta);
            try
            {
                // PostgreSQL of the partner ERP; the server refuses to run as root, so root runs it as postgres.
                Assert.True(Directory.Exists("/usr/lib/postgresql"), "The PostgreSQL server (Debian package postgresql) is not installed.");
                // Takes the last version folder in string order as the server's bin directory.
                sPgBin = Directory.GetDirectories("/usr/lib/postgresql").OrderBy(s => s).Last() + "/bin/";
                sPgDados = Path.Combine(sPasta, "pg");
                bRoot = geteuid() == 0;
                // Gives the postgres user ownership of the folder, so initdb can write in it.
                if (bRoot) Assert.Equal(0, Executar("chown", "postgres \"" + sPasta + "\"", false));
                PortaPg = PortaLivre();
                // Trust authentication lets AbrirPg connect with no password. --no-sync skips
                // flushing to disk.
                Assert.Equal(0, Executar(sPgBin + "initdb", "-D \"" + sPgDados + "\" -A trust -U postgres -E UTF8 --locale=C.UTF-8 --no-sync", bRoot));
                Assert.Equal(0, Executar(sPgBin + "pg_ctl", "-D \"" + sPgDados + "\" -w -l \"" + sPgDados + ".log\" -o \"-p " + PortaPg
                    + " -k " + sPasta + " -c listen_addresses=127.0.0.1 -c fsync=off\" start", bRoot));
                // Run in the postgres database, since erp_loja does not exist yet.
                Pg("create database erp_loja", "postgres");
                // The partner's schema, with its product, batch and platform-order tables.
                Pg("create schema " + Schema + ";"
                    + " create table " + Schema + ".welsarel_1_produtos (id serial primary key, produto_descricao varchar(100), produto_codbarra varchar(20),"
                    + " produto_codfabricante varchar(20), produto_codauxiliar varchar(20), produto_descrreduzida varchar(60), produto_tipoproduto varchar(10),"
                    + " produto_marca varchar(60), produto_grupo varchar(60), produto_subgrupo varchar(60), produto_categoria varchar(60),"
                    + " produto_pesomedidas varchar(10), produto_unidade varchar(30), produto_qtde_caixa numeric(12,3), custo numeric(12,2),"
                    + " preco_venda numeric(12,2), estoque numeric(12,3), inativo char(1));"
                    + " create table " + Schema + ".welsarel_2_lotes (id serial primary key, id_produto int, estoque numeric(12,3), lote varchar(20), vencimento date);"
                    + " create table " + Schema + ".plataforma_pedidos (id serial primary key, dados text, data_inclusao timestamp, integracao_id int, pedido_id varchar(60),"
                    + " plataforma_id int, plataforma_nome varchar(60), status varchar(20), chavenfe varchar(60), xmlnfe text, ultima_atualizacao timestamp)");

                // SQL Server stand-in, with the store's structure.
                PortaSql = PortaLivre();
                // The SQL Server process is given its port and its data folder as arguments.
                oSql = Process.Start(new ProcessStartInfo("dotnet", "\"" + Path.Combine(Raiz(), "stubs", "SqlServer", "bin", "SqlServer.dll") + "\" " + PortaSql + " \"" + Path.Combine(sPasta, "sql") + "\"")
                { UseShellExecute = false, RedirectStandardOutput = true });
                // Reads its first output line, which blocks until the process writes it, and
                // expects "listening" in it.
                Assert.Contains("listening", oSql.StandardOutput.ReadLine());
                var oDados = new Conexao.Util.Server { sIP = "127.0.0.1," + PortaSql, sPorta = PortaSql.ToString(), sUser = "sa", sPWD = "senha", sBD = Loja, iTimer = 120 };
                // Built as at a first start: no company row yet (Script.Reducao reads its UF), whatever an earlier test left.
                var drEmpresa = Auxiliares.Publicas.drEmpresa;
                Auxiliares.Publicas.drEmpresa = null;
                // Builds the store's structure into LOJA. It must return true.
                Assert.True(Conexao.Util.VerificaBanco(null, oDados, Auxiliar.TipoConexao.Local, true, "", "N", ""));
                Auxiliares.Publicas.drEmpresa = drEmpresa;
                // Writes dados.cfg with the contract section.
                EscreverCfg(true);
            }
            catch
            {
                // Stops whatever had started before the failure. The exception still propagates,
                // so the fixture fails.
                Dispose();
                throw;
            }
        }

        /// <summary>dados.cfg as the program keeps it: the web database (section Online) and the store's contract.</summary>
        public void EscreverCfg(bool bContrato)
        {
            // Each Online value is written encrypted through Auxiliar.Cript, as the program reads
            // it.
            var aux = new Auxiliar();
            // With bContrato false, the file lacks the [Contrato] section.
            File.WriteAllText(sCfg, "[Online]\nIP=" + aux.Cript("127.0.0.1," + PortaSql, 'X') + "\nUser=" + aux.Cript("sa", 'X')
                + "\nSenha=" + aux.Cript("senha", 'X') + "\nBanco=" + aux.Cript(Loja, 'X') + "\n" + (bContrato ? "[Contrato]\nLoja=" + Loja + "\n" : ""));
        }

        /// <summary>The partner database's connection settings, as an integration's configuration holds them.</summary>
        public IntegracaoERP.DadosBancoIntegracoes DadosPg() => new IntegracaoERP.DadosBancoIntegracoes
        { sHost = "127.0.0.1", sPorta = PortaPg.ToString(), sBanco = "erp_loja", sUsuario = "postgres", sSenha = "x", sSchema = Schema };

        NpgsqlConnection AbrirPg(string sBanco)
        {
            // Pooling=false makes each Dispose close the connection itself.
            var cn = new NpgsqlConnection("Host=127.0.0.1;Port=" + PortaPg + ";Username=postgres;Database=" + sBanco + ";Pooling=false");
            cn.Open();
            return cn;
        }

        /// <summary>
        /// Runs a statement in erp_loja unless another database is named.
        /// </summary>
        public void Pg(string sSql, string sBanco = "erp_loja")
        {
            using (var cn = AbrirPg(sBanco))
            using (var cmd = new NpgsqlCommand(sSql, cn)) cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Fills a DataTable from a query on erp_loja.
        /// </summary>
        public System.Data.DataTable LerPg(string sSql)
        {
            using (var cn = AbrirPg("erp_loja"))
            using (var da = new NpgsqlDataAdapter(sSql, cn))
            {
                var dt = new System.Data.DataTable();
                da.Fill(dt);
                return dt;
            }
        }

        public System.Data.SqlClient.SqlConnection AbrirSql()
        {
            // Pooling is off, and MARS lets one connection keep more than one open reader.
            var cn = new System.Data.SqlClient.SqlConnection("Data Source=127.0.0.1," + PortaSql + ";User ID=sa;Password=senha;Initial Catalog=" + Loja + ";MultipleActiveResultSets=true;Pooling=false");
            cn.Open();
            return cn;
        }

        /// <summary>Runs a statement on the store database, with its parameters as name, value pairs.</summary>
        public void Sql(string sSql, params object[] aPar)
        {
            using (var cn = AbrirSql())
            using (var cmd = new System.Data.SqlClient.SqlCommand(sSql, cn))
            {
                // aPar is read as name, value pairs. A null value is sent as DBNull, that is, SQL
                // NULL.
                for (int i = 0; i < aPar.Length; i += 2) cmd.Parameters.AddWithValue((string)aPar[i], aPar[i + 1] ?? DBNull.Value);
                cmd.ExecuteNonQuery();
            }
        }

        public System.Data.DataTable LerSql(string sSql, params object[] aPar)
        {
            using (var cn = AbrirSql())
            using (var cmd = new System.Data.SqlClient.SqlCommand(sSql, cn))
            {
                for (int i = 0; i < aPar.Length; i += 2) cmd.Parameters.AddWithValue((string)aPar[i], aPar[i + 1] ?? DBNull.Value);
                var dt = new System.Data.DataTable();
                // Runs the command, with its parameters, and fills the table from it.
                new System.Data.SqlClient.SqlDataAdapter(cmd).Fill(dt);
                return dt;
            }
        }

        public void Dispose()
        {
            // Closes the program's pooled SqlClient connections before their server is killed.
            System.Data.SqlClient.SqlConnection.ClearAllPools();
            // oSql is null when the constructor failed before starting it.
            // InvalidOperationException is passed over.
            try { oSql?.Kill(); oSql?.WaitForExit(5000); } catch (InvalidOperationException) { }
            // Stops PostgreSQL without waiting for clients, only if its data folder was created.
            if (sPgDados != null && Directory.Exists(sPgDados)) Executar(sPgBin + "pg_ctl", "-D \"" + sPgDados + "\" -m immediate stop", bRoot);
            // Both deletes are in one try, so the file goes before the TXT folder. A missing
            // folder raises an IOException, which is passed over.
            try { File.Delete(sCfg); Directory.Delete(Path.Combine(Environment.CurrentDirectory, "TXT"), true); } catch (IOException) { }
            // Deletes the temporary folder with the PostgreSQL and SQL Server data.
            try { Directory.Delete(sPasta, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// Tests in the "P015" collection share one Hosts instance, created before the first of them
    /// and disposed after the last.
    /// </summary>
    [CollectionDefinition("P015")]
    public class Colecao : ICollectionFixture<Hosts> { }
}
