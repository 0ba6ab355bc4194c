// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// Cursors (DECLARE ... CURSOR FOR, OPEN, FETCH NEXT ... INTO, CLOSE, DEALLOCATE; global to the
// connection, as SQL Server's are by default): the query runs at OPEN and FETCH reads its rows in
// turn, as a static cursor does. The index and file upkeep the program runs: ALTER INDEX ...
// REBUILD/REORGANIZE is SQLite's REINDEX, DBCC SHRINKDATABASE and SHRINKFILE of the data file
// VACUUM, SHRINKFILE of the log (SQLite's write-ahead log) its checkpoint, and
// sys.dm_db_index_physical_stats counts the b-tree pages of each index in a copy of the file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    /// <summary>
    /// Runs cursors and index and file upkeep on SQLite. DECLARE keeps a cursor's SELECT under its
    /// name for the session, and OPEN runs it once and holds every row. FETCH copies the next row
    /// into variables and sets the fetch status. CLOSE drops the rows and DEALLOCATE drops the
    /// name. ALTER INDEX, the DBCC shrinks and page counting become REINDEX, VACUUM, a log
    /// checkpoint and a walk of the b-trees in a copied file.
    /// </summary>
    sealed class Cursor
    {
        public SelectStatement Select; public List<OutCol> Cols; public List<object[]> Rows; public int Next;
    }

    sealed partial class Session
    {
        readonly Dictionary<string, Cursor> cursors = new Dictionary<string, Cursor>(StringComparer.OrdinalIgnoreCase);
        long fetchStatus = -1;

        void DeclareCursor(DeclareCursorStatement dc)
        {
            if (cursors.ContainsKey(dc.Name.Value)) throw new TsqlException(16915, "A cursor with the name '" + dc.Name.Value + "' already exists.");
            // Only the SELECT is kept, so options such as LOCAL, SCROLL, STATIC or FOR UPDATE are
            // not read, unlike SQL Server, which honours them.
            cursors[dc.Name.Value] = new Cursor { Select = dc.CursorDefinition.Select };
        }

        Cursor CursorOf(CursorId id)
        {
            string name = id.Name.Identifier?.Value ?? throw NotSupported("cursor variable");
            return cursors.TryGetValue(name, out var c) ? c : throw new TsqlException(16916, "A cursor with the name '" + name + "' does not exist.");
        }

        void CursorStatement(CursorStatement st)
        {
            var c = CursorOf(st.Cursor);
            switch (st)
            {
                case OpenCursorStatement:
                    {
                        if (c.Rows != null) throw new TsqlException(16905, "The cursor is already open.");
                        var q = tx.Query(c.Select.QueryExpression, null);
                        c.Rows = Rows(Ctes(c.Select.WithCtesAndXmlNamespaces) + q.Sql);
                        c.Cols = q.Cols; c.Next = 0;
                        rowCount = c.Rows.Count;
                        break;
                    }
                case FetchCursorStatement f:
                    {
                        // Only NEXT is accepted, whereas SQL Server also has FIRST, LAST, PRIOR,
                        // ABSOLUTE and RELATIVE on scroll cursors; a FETCH without INTO, which
                        // returns the row as a result set in SQL Server, throws here.
                        if (f.FetchType != null && f.FetchType.Orientation != FetchOrientation.None && f.FetchType.Orientation != FetchOrientation.Next)
                            throw NotSupported("FETCH " + f.FetchType.Orientation.ToString().ToUpperInvariant());
                        if (f.IntoVariables.Count == 0) throw NotSupported("FETCH without INTO");
                        foreach (var v in f.IntoVariables)
                            if (!vars.ContainsKey(v.Name)) throw new TsqlException(137, "Must declare the scalar variable \"" + v.Name + "\".");
                        if (c.Rows == null) throw new TsqlException(16917, "Cursor is not open.");
                        if (f.IntoVariables.Count != c.Cols.Count) throw new TsqlException(16924, "Cursorfetch: The number of variables declared in the INTO list must match that of selected columns.");
                        if (c.Next >= c.Rows.Count) { fetchStatus = -1; break; }
                        var row = c.Rows[c.Next++];
                        for (int i = 0; i < row.Length; i++)
                        {
                            var v = vars[f.IntoVariables[i].Name];
                            v.Value = Conv.To(row[i], v.Type, c.Cols[i].Type);
                        }
                        fetchStatus = 0;
                        break;
                    }
                case CloseCursorStatement:
                    if (c.Rows == null) throw new TsqlException(16917, "Cursor is not open.");
                    c.Rows = null;
                    break;
                case DeallocateCursorStatement:
                    cursors.Remove(st.Cursor.Name.Identifier.Value);
                    break;
                default: throw NotSupported(st.GetType().Name);
            }
        }

        void AlterIndex(AlterIndexStatement ai)
        {
            if (ai.AlterIndexType != AlterIndexType.Rebuild && ai.AlterIndexType != AlterIndexType.Reorganize)
                throw NotSupported("ALTER INDEX " + ai.AlterIndexType.ToString().ToUpperInvariant());
            var t = Table(ai.OnName, false);
            if (t == null || t.Kind == "S") throw new TsqlException(1088, "Cannot find the object \"" + Name(ai.OnName) + "\" because it does not exist or you do not have permissions.");
            if (ai.All) { NonQuery("REINDEX " + t.SqlName); return; }
            string name = ai.Name.Value;
            var type = Catalog.Scalar(cn, "SELECT type FROM __obj WHERE name = @n AND parent = @p AND type IN ('IX','PK','UQ')", ("@n", name), ("@p", t.Id)) as string;
            if (type == null) throw new TsqlException(1088, "Cannot find the object \"" + name + "\" because it does not exist or you do not have permissions.");
            NonQuery("REINDEX " + (type == "IX" ? Q("__i_" + t.Id + "_" + name) : Catalog.KeyIndexName(name)));
        }

        void Dbcc(DbccStatement st)
        {
            if (st.Command != DbccCommand.ShrinkDatabase && st.Command != DbccCommand.ShrinkFile) throw NotSupported("DBCC " + st.Command.ToString().ToUpperInvariant());
            if (TranCount > 0) throw new TsqlException(226, "DBCC " + st.Command.ToString().ToUpperInvariant() + " statement not allowed within multi-statement transaction.");
            SqlType tt = SqlType.Null;
            // Only the first argument is read, so a target size or percent and options such as
            // NOTRUNCATE or TRUNCATEONLY are not read. No result set of file sizes comes back,
            // though SQL Server's shrink commands return one.
            string file = st.Literals.Count == 0 ? null : Conv.ToText(Eval(st.Literals[0].Value, out tt), tt);
            if (st.Command == DbccCommand.ShrinkDatabase)
            {
                if (file != null && file != "0" && !file.Equals(DbName, StringComparison.OrdinalIgnoreCase))
                {
                    if (!Db.Names().Contains(file, StringComparer.OrdinalIgnoreCase)) throw new TsqlException(2520, "Could not find database '" + file + "'. The database either does not exist, or was dropped before a statement tried to use it. Verify if the database exists by querying the sys.databases catalog view.");
                    using var other = OpenFile(Db.Get(file).Path, SqliteOpenMode.ReadWrite);
                    Catalog.Exec(other, "VACUUM");
                    return;
                }
                NonQuery("VACUUM");
            }
            else if (file == "1" || DbName.Equals(file, StringComparison.OrdinalIgnoreCase)) NonQuery("VACUUM");
            else if (file == "2" || (DbName + "_log").Equals(file, StringComparison.OrdinalIgnoreCase)) Rows("PRAGMA wal_checkpoint(TRUNCATE)");
            else throw new TsqlException(8985, "Could not locate file '" + file + "' for database '" + DbName + "' in sys.database_files. The file either does not exist, or was dropped.");
        }

        public string DbPath => db.Path;
        public string LogPath => db.LogPath;

        // The pages of each index, for sys.dm_db_index_physical_stats: the b-tree from its root page,
        // read in a copy of the database (the file itself may still have its latest pages in the log).
        // Only the current database's indexes can be read.
        public void CountPages(object dbid)
        {
            Catalog.RefreshDatabases(cn);
            if (dbid != null && Conv.ToDecimal(dbid) != Convert.ToDecimal(Catalog.Scalar(cn, "SELECT id FROM temp.__dbs WHERE name = @n", ("@n", DbName))))
                throw new TsqlException(40515, "Reference to database and/or server name in 'sys.dm_db_index_physical_stats' is not supported in this version of SQL Server.");
            Exec("DELETE FROM temp.__pages");
            string copy = Path.GetTempFileName();
            try
            {
                var roots = new List<(string, long)>();
                using (var dst = OpenFile(copy, SqliteOpenMode.ReadWrite))
                {
                    cn.BackupDatabase(dst);
                    Catalog.Exec(dst, "PRAGMA journal_mode=DELETE");
                    using var cmd = dst.CreateCommand();
                    cmd.CommandText = "SELECT name, rootpage FROM sqlite_master WHERE type = 'index' AND rootpage > 0";
                    using var r = cmd.ExecuteReader();
                    while (r.Read()) roots.Add((r.GetString(0), r.GetInt64(1)));
                }
                var f = File.ReadAllBytes(copy);
                int size = f[16] << 8 | f[17];
                if (size == 1) size = 65536;
                foreach (var (name, root) in roots)
                    Catalog.Exec(cn, "INSERT INTO temp.__pages VALUES (@n, @p)", ("@n", name), ("@p", TreePages(f, size, root)));
            }
            finally { File.Delete(copy); }
        }

        // Interior pages (types 2 and 5) hold their children's numbers in each cell and after the header.
        static long TreePages(byte[] f, int size, long root)
        {
            static long At(byte[] f, long o) => (long)f[o] << 24 | (long)f[o + 1] << 16 | (long)f[o + 2] << 8 | f[o + 3];
            var seen = new HashSet<long>();
            var todo = new Stack<long>();
            todo.Push(root);
            while (todo.Count > 0)
            {
                long p = todo.Pop();
                if (p < 1 || p * size > f.Length || !seen.Add(p)) continue;
                long start = (p - 1) * size, h = start + (p == 1 ? 100 : 0);
                if (f[h] != 2 && f[h] != 5) continue;
                int cells = f[h + 3] << 8 | f[h + 4];
                todo.Push(At(f, h + 8));
                for (int i = 0; i < cells; i++) todo.Push(At(f, start + (f[h + 12 + 2 * i] << 8 | f[h + 13 + 2 * i])));
            }
            return seen.Count;
        }
    }
}
