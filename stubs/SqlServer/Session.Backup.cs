// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// BACKUP DATABASE ... TO DISK writes a copy of the database's SQLite file to the named file;
// RESTORE DATABASE ... FROM DISK reads such a copy back over the database. KILL ends another
// session, which a restore needs, since it wants the database to itself.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    sealed partial class Session
    {
        // The open sessions, as sys.sysprocesses lists them; Kill closes the session's connection.
        static readonly List<Session> live = new List<Session>();
        public Action Kill;
        readonly System.Threading.ManualResetEventSlim ended = new System.Threading.ManualResetEventSlim();
        public long Spid => 50 + id;

        public static List<Session> Live() { lock (live) return live.ToList(); }

        void Backup(BackupDatabaseStatement st)
        {
            if (TranCount > 0) throw new TsqlException(3021, "Cannot perform a backup or restore operation within a transaction.");
            foreach (var o in st.Options.Where(o => o.OptionKind != BackupOptionKind.Init && o.OptionKind != BackupOptionKind.Format))
                throw NotSupported("BACKUP WITH " + o.OptionKind.ToString().ToUpperInvariant());
            string name = DatabaseName(st.DatabaseName), file = Device(st.Devices);
            if (!Db.Names().Contains(name, StringComparer.OrdinalIgnoreCase))
                throw new TsqlException(911, "Database '" + name + "' does not exist. Make sure that the name is entered correctly.");
            if (File.Exists(file))
            {
                // An existing file is only overwritten here, and only when INIT or FORMAT is
                // given; SQL Server without them appends a further backup set to the file.
                if (st.Options.Count == 0) throw NotSupported("BACKUP to an existing file without INIT");
                File.Delete(file);
            }
            try
            {
                using var src = OpenFile(Db.Get(name).Path, SqliteOpenMode.ReadOnly);
                using var dst = OpenFile(file, SqliteOpenMode.ReadWriteCreate);
                src.BackupDatabase(dst);
                Catalog.Exec(dst, "PRAGMA journal_mode=DELETE");
            }
            catch (SqliteException ex) { throw new TsqlException(3201, "Cannot open backup device '" + file + "'. Operating system error: " + ex.Message); }
        }

        void Restore(RestoreStatement st)
        {
            if (st.Kind != RestoreStatementKind.Database) throw NotSupported("RESTORE " + st.Kind.ToString().ToUpperInvariant());
            if (TranCount > 0) throw new TsqlException(3021, "Cannot perform a backup or restore operation within a transaction.");
            foreach (var o in st.Options.Where(o => o.OptionKind != RestoreOptionKind.Recovery && o.OptionKind != RestoreOptionKind.Replace))
                throw NotSupported("RESTORE WITH " + o.OptionKind.ToString().ToUpperInvariant());
            string name = DatabaseName(st.DatabaseName), file = Device(st.Devices);
            if (name.Equals(DbName, StringComparison.OrdinalIgnoreCase))
                throw new TsqlException(3102, "RESTORE cannot process database '" + name + "' because it is in use by this session. It is recommended that the master database be used when performing this operation.");
            if (Live().Any(s => s != this && name.Equals(s.DbName, StringComparison.OrdinalIgnoreCase)))
                throw new TsqlException(3101, "Exclusive access could not be obtained because the database is in use.");
            if (!File.Exists(file)) throw new TsqlException(3201, "Cannot open backup device '" + file + "'. Operating system error 2(The system cannot find the file specified.).");
            var d = Db.Get(name);
            try
            {
                using var src = OpenFile(file, SqliteOpenMode.ReadOnly);
                using var dst = OpenFile(d.Path, SqliteOpenMode.ReadWriteCreate);
                src.BackupDatabase(dst);
            }
            catch (SqliteException ex)
            {
                Console.Error.WriteLine(ex);
                throw new TsqlException(3241, "The media family on device '" + file + "' is incorrectly formed. SQL Server cannot process this media family.");
            }
            lock (d.Identity) d.Identity.Clear();
            d.Version++;
        }

        void KillSession(KillStatement st)
        {
            long spid = (long)Conv.ToDecimal(Eval(st.Parameter, out _));
            if (spid == Spid) throw new TsqlException(6104, "Cannot use KILL to kill your own process.");
            var s = Live().FirstOrDefault(x => x.Spid == spid) ?? throw new TsqlException(6106, "Process ID " + spid + " is not an active process ID.");
            lock (live) live.Remove(s);
            s.Kill?.Invoke();
            s.ended.Wait(10000);
        }

        string DatabaseName(IdentifierOrValueExpression n) => n.Identifier?.Value ?? Conv.ToText(Eval(n.ValueExpression, out var t), t);

        // The one disk file named; a Windows path is read as the program's client maps it under MONO_IOMAP.
        string Device(IList<DeviceInfo> devices)
        {
            // Exactly one disk file is taken here, while SQL Server can also stripe a backup
            // across several devices.
            if (devices.Count != 1 || devices[0].DeviceType != DeviceType.Disk || devices[0].PhysicalDevice == null) throw NotSupported("backup device");
            string file = Conv.ToText(Eval(devices[0].PhysicalDevice, out var t), t);
            return Path.DirectorySeparatorChar == '/' ? Regex.Replace(file, "^[A-Za-z]:", "").Replace('\\', '/') : file;
        }

        static SqliteConnection OpenFile(string path, SqliteOpenMode mode)
        {
            var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = path, Mode = mode, Pooling = false }.ToString());
            c.Open();
            Catalog.Exec(c, "PRAGMA busy_timeout=30000");
            return c;
        }
    }
}
