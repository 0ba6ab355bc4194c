// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// The catalog: SQLite forgets declared types and cannot add constraints to a table, so each
// database file keeps its own tables of objects (__obj), columns (__col) and key columns (__key),
// and the catalog views the program queries (sys.tables, sys.columns, sys.objects,
// INFORMATION_SCHEMA.*...) are read from them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    /// <summary>
    /// ColInfo and TableInfo hold a table's or view's columns as Catalog.Load reads them from __obj
    /// and __col; catalog views instead get a TableInfo of kind S, built once from the Views list.
    /// Db.Get caches one Db per name for the whole process, under a lock, pointing at a .db file
    /// whose name matches case-insensitively or at a new path in Folder. Every new SQLite
    /// connection must go through Prepare before a catalog view is read, because the views and the
    /// __dbs, __procs and __pages tables behind them are temporary and live only with that
    /// connection; RefreshDatabases refills __dbs and __procs.
    /// </summary>
    sealed class ColInfo
    {
        public string Name; public SqlType Type; public bool Nullable = true, Identity;
        public long Seed = 1, Incr = 1, DefaultId; public string DefaultSql, Sql; public int ColId;
        public ColInfo(string name, SqlType type) { Name = name; Type = type; }
    }

    sealed class TableInfo
    {
        public string Name, Kind, SqlName;  // Kind: U table, V view, S catalog view, T temporary table
        public long Id;
        public List<ColInfo> Cols = new List<ColInfo>();
        public ColInfo Find(string n) => Cols.FirstOrDefault(c => c.Name.Equals(n, StringComparison.OrdinalIgnoreCase));
    }

    // One database: its file, a schema version that tells sessions when to reload their cache,
    // and the identity counters (which, as in SQL Server, do not go back on rollback).
    sealed class Db
    {
        public string Name, Path;
        public int Version;
        public readonly Dictionary<string, long> Identity = new Dictionary<string, long>(StringComparer.OrdinalIgnoreCase);
        static readonly Dictionary<string, Db> all = new Dictionary<string, Db>(StringComparer.OrdinalIgnoreCase);
        public static string Folder;

        public static Db Get(string name)
        {
            lock (all)
            {
                if (!all.TryGetValue(name, out Db db))
                {
                    string file = Directory.GetFiles(Folder, "*.db").FirstOrDefault(f => System.IO.Path.GetFileNameWithoutExtension(f).Equals(name, StringComparison.OrdinalIgnoreCase));
                    db = new Db { Name = file == null ? name : System.IO.Path.GetFileNameWithoutExtension(file), Path = file ?? System.IO.Path.Combine(Folder, name + ".db") };
                    all[name] = db;
                }
                return db;
            }
        }

        // SQL Server's log of a database made without file names is <name>_log.ldf, and the program
        // finds the log by that ending: the stand-in's log, SQLite's write-ahead log, stands there as a link.
        public string LogPath => System.IO.Path.ChangeExtension(Path, null) + "_log.ldf";

        public static List<string> Names() => Directory.GetFiles(Folder, "*.db").Select(f => System.IO.Path.GetFileNameWithoutExtension(f)).OrderBy(n => n).ToList();
    }

    static class Catalog
    {
        public const string Schema = @"
CREATE TABLE IF NOT EXISTS __obj(id INTEGER PRIMARY KEY, name TEXT COLLATE TSQL, type TEXT COLLATE TSQL, parent INTEGER, ref INTEGER, created TEXT, modified TEXT, def TEXT);
CREATE TABLE IF NOT EXISTS __col(obj INTEGER, colid INTEGER, name TEXT COLLATE TSQL, type TEXT, sysid INTEGER, maxlen INTEGER, prec INTEGER, scale INTEGER,
  nullable INTEGER, ident INTEGER, seed INTEGER, incr INTEGER, dflt INTEGER, PRIMARY KEY(obj, colid));
CREATE TABLE IF NOT EXISTS __key(obj INTEGER, pos INTEGER, col TEXT COLLATE TSQL, refcol TEXT COLLATE TSQL);
CREATE TABLE IF NOT EXISTS __user(name TEXT COLLATE TSQL PRIMARY KEY, login TEXT COLLATE TSQL, created TEXT);
CREATE TABLE IF NOT EXISTS __role(role TEXT COLLATE TSQL, member TEXT COLLATE TSQL, PRIMARY KEY(role, member));
";

        // The server's logins (SQL logins: the password's SHA-256), kept in master's file, which every other
        // database's connection attaches as srv.
        const string Logins = "CREATE TABLE IF NOT EXISTS srv.__login(name TEXT COLLATE TSQL PRIMARY KEY, hash TEXT, dbname TEXT, language TEXT, created TEXT);";

        static readonly string[] TypeNames = { "image:34", "text:35", "uniqueidentifier:36", "date:40", "time:41", "datetime2:42", "datetimeoffset:43",
            "tinyint:48", "smallint:52", "int:56", "smalldatetime:58", "real:59", "money:60", "datetime:61", "float:62", "sql_variant:98", "ntext:99",
            "bit:104", "decimal:106", "numeric:108", "smallmoney:122", "bigint:127", "varbinary:165", "varchar:167", "binary:173", "char:175",
            "timestamp:189", "nvarchar:231", "nchar:239", "xml:241", "sysname:231" };

        public static int SysId(SqlType t) => int.Parse(TypeNames.First(n => n.StartsWith(t.Name + ":")).Split(':')[1]);

        public static int MaxLen(SqlType t) => t.Name switch
        {
            "char" or "varchar" or "binary" or "varbinary" => t.Len,
            "nchar" or "nvarchar" => t.Len < 0 ? -1 : t.Len * 2,
            "int" or "smalldatetime" or "real" or "smallmoney" => 4, "bigint" or "money" or "float" or "datetime" or "datetime2" or "timestamp" => 8,
            "smallint" => 2, "tinyint" or "bit" => 1, "date" => 3, "time" => 5, "datetimeoffset" => 10, "uniqueidentifier" => 16,
            "decimal" or "numeric" => t.Prec <= 9 ? 5 : t.Prec <= 19 ? 9 : t.Prec <= 28 ? 13 : 17,
            "text" or "ntext" or "image" => 16, _ => -1
        };

        public static int Prec(SqlType t) => t.Name switch
        {
            "int" => 10, "bigint" => 19, "smallint" => 5, "tinyint" => 3, "bit" => 1, "decimal" or "numeric" => t.Prec, "money" => 19, "smallmoney" => 10,
            "float" => 53, "real" => 24, "datetime" => 23, "smalldatetime" => 16, "date" => 10, "time" => 16, "datetime2" => 27, "datetimeoffset" => 34, _ => 0
        };

        /// <summary>
        /// time, datetime2 and datetimeoffset always get scale 7, and Prec gives them their full
        /// precision, whatever fraction the column declared. SQL Server reports the declared one:
        /// datetime2(3) shows precision 23 and scale 3, but here it shows 27 and 7.
        /// </summary>
        public static int Scale(SqlType t) => t.Name switch { "decimal" or "numeric" => t.Scale, "money" or "smallmoney" => 4, "datetime" => 3, "time" or "datetime2" or "datetimeoffset" => 7, _ => 0 };


        // Catalog views: name, columns with their SQL Server types, and the SQLite query that reads them.
        public static readonly (string Name, string Cols, string Sql)[] Views =
        {
            ("sys.objects", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, is_published bit, is_schema_published bit",
             @"SELECT name, id, NULL, 1, ifnull(parent,0), type, CASE type WHEN 'U' THEN 'USER_TABLE' WHEN 'V' THEN 'VIEW' WHEN 'P' THEN 'SQL_STORED_PROCEDURE'
               WHEN 'PK' THEN 'PRIMARY_KEY_CONSTRAINT' WHEN 'UQ' THEN 'UNIQUE_CONSTRAINT' WHEN 'F' THEN 'FOREIGN_KEY_CONSTRAINT' WHEN 'D' THEN 'DEFAULT_CONSTRAINT'
               WHEN 'C' THEN 'CHECK_CONSTRAINT' END, created, modified, 0, 0, 0 FROM __obj WHERE type <> 'IX'"),
            ("sys.tables", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, max_column_id_used int, uses_ansi_nulls bit, temporal_type tinyint",
             @"SELECT name, id, NULL, 1, 0, type, 'USER_TABLE', created, modified, 0, (SELECT max(colid) FROM __col WHERE obj = id), 1, 0 FROM __obj WHERE type = 'U'"),
            ("sys.views", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit",
             @"SELECT name, id, NULL, 1, 0, type, 'VIEW', created, modified, 0 FROM __obj WHERE type = 'V'"),
            ("sys.procedures", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit",
             @"SELECT name, id, NULL, 1, 0, type, 'SQL_STORED_PROCEDURE', created, modified, 0 FROM __obj WHERE type = 'P'"),
            ("sys.columns", "object_id int, name sysname, column_id int, system_type_id tinyint, user_type_id int, max_length smallint, precision tinyint, scale tinyint, collation_name sysname, is_nullable bit, is_identity bit, is_computed bit, default_object_id int, rule_object_id int, is_rowguidcol bit",
             @"SELECT obj, name, colid, sysid, sysid, maxlen, prec, scale, CASE WHEN sysid IN (35,99,167,175,231,239) THEN 'SQL_Latin1_General_CP1_CI_AS' END,
               nullable, ident, 0, ifnull(dflt,0), 0, 0 FROM __col"),
            ("sys.types", "name sysname, system_type_id tinyint, user_type_id int, schema_id int, max_length smallint, precision tinyint, scale tinyint, is_nullable bit, is_user_defined bit",
             "SELECT column1, column2, column3, 4, 0, 0, 0, 1, 0 FROM (VALUES " + string.Join(",", TypeNames.Select(n => n.Split(':')).Select(p => $"('{p[0]}', {p[1]}, {(p[0] == "sysname" ? 256 : int.Parse(p[1]))})")) + ")"),
            ("sys.schemas", "name sysname, schema_id int, principal_id int", "SELECT 'dbo', 1, 1 UNION ALL SELECT 'INFORMATION_SCHEMA', 3, 3 UNION ALL SELECT 'sys', 4, 4"),
            ("sys.key_constraints", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, unique_index_id int, is_system_named bit",
             @"SELECT name, id, NULL, 1, parent, type, CASE type WHEN 'PK' THEN 'PRIMARY_KEY_CONSTRAINT' ELSE 'UNIQUE_CONSTRAINT' END, created, modified, 0, id, 0 FROM __obj WHERE type IN ('PK','UQ')"),
            ("sys.foreign_keys", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, referenced_object_id int, key_index_id int, is_disabled bit, is_not_trusted bit, delete_referential_action tinyint, update_referential_action tinyint",
             @"SELECT name, id, NULL, 1, parent, type, 'FOREIGN_KEY_CONSTRAINT', created, modified, 0, ref, 1, 0, 0, 0, 0 FROM __obj WHERE type = 'F'"),
            ("sys.foreign_key_columns", "constraint_object_id int, constraint_column_id int, parent_object_id int, parent_column_id int, referenced_object_id int, referenced_column_id int",
             @"SELECT o.id, k.pos, o.parent, (SELECT colid FROM __col WHERE obj = o.parent AND name = k.col), o.ref, (SELECT colid FROM __col WHERE obj = o.ref AND name = k.refcol)
               FROM __obj o JOIN __key k ON k.obj = o.id WHERE o.type = 'F'"),
            ("sys.default_constraints", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, parent_column_id int, definition nvarchar(max), is_system_named bit",
             @"SELECT name, id, NULL, 1, parent, type, 'DEFAULT_CONSTRAINT', created, modified, 0, (SELECT colid FROM __col WHERE dflt = __obj.id), def, 0 FROM __obj WHERE type = 'D'"),
            ("sys.check_constraints", "name sysname, object_id int, principal_id int, schema_id int, parent_object_id int, type char(2), type_desc nvarchar(60), create_date datetime, modify_date datetime, is_ms_shipped bit, definition nvarchar(max)",
             @"SELECT name, id, NULL, 1, parent, type, 'CHECK_CONSTRAINT', created, modified, 0, def FROM __obj WHERE type = 'C'"),
            ("sys.indexes", "object_id int, name sysname, index_id int, type tinyint, type_desc nvarchar(60), is_unique bit, is_primary_key bit, is_unique_constraint bit",
             @"SELECT parent, name, id, 2, 'NONCLUSTERED', CASE WHEN type IN ('PK','UQ') OR def = 'UNIQUE' THEN 1 ELSE 0 END, type = 'PK', type = 'UQ' FROM __obj WHERE type IN ('PK','UQ','IX')"),
            ("sys.index_columns", "object_id int, index_id int, index_column_id int, column_id int, key_ordinal tinyint, is_descending_key bit, is_included_column bit",
             @"SELECT o.parent, o.id, k.pos, (SELECT colid FROM __col WHERE obj = o.parent AND name = k.col), k.pos, 0, 0 FROM __obj o JOIN __key k ON k.obj = o.id WHERE o.type IN ('PK','UQ','IX')"),
            ("sys.databases", "name sysname, database_id int, create_date datetime, compatibility_level tinyint, collation_name sysname, state tinyint, state_desc nvarchar(60), recovery_model_desc nvarchar(60)",
             "SELECT name, id, NULL, 150, 'SQL_Latin1_General_CP1_CI_AS', 0, 'ONLINE', 'SIMPLE' FROM temp.__dbs"),
            ("sys.sysprocesses", "spid smallint, dbid smallint, loginame nchar(128)",
             "SELECT spid, (SELECT id FROM temp.__dbs WHERE name = db), login FROM temp.__procs"),
            ("sys.database_files", "file_id int, type tinyint, type_desc nvarchar(60), data_space_id int, name sysname, physical_name nvarchar(260), state tinyint, state_desc nvarchar(60), size int, max_size int, growth int",
             @"SELECT 1, 0, 'ROWS', 1, tsql_db(), tsql_dbfile(), 0, 'ONLINE', (SELECT page_count * page_size / 8192 FROM pragma_page_count, pragma_page_size), -1, 1
               UNION ALL SELECT 2, 1, 'LOG', 0, tsql_db() || '_log', tsql_logfile(), 0, 'ONLINE', tsql_filesize(tsql_dbfile() || '-wal') / 8192, -1, 1"),
            ("sys.sysfiles", "fileid smallint, groupid smallint, size int, maxsize int, growth int, status int, perf int, name sysname, filename nvarchar(260)",
             @"SELECT file_id, data_space_id, size, max_size, growth, CASE type WHEN 1 THEN 66 ELSE 2 END, 0, name, physical_name FROM temp.""sys.database_files"""),
            // Read through the function sys.dm_db_index_physical_stats(database, object, index, partition, mode).
            ("sys.dm_db_index_physical_stats", "database_id smallint, object_id int, index_id int, partition_number int, index_type_desc nvarchar(60), avg_fragmentation_in_percent float, page_count bigint",
             @"SELECT (SELECT id FROM temp.__dbs WHERE name = tsql_db()), o.parent, o.id, 1, 'NONCLUSTERED INDEX', 0.0, ifnull(p.pages, 0)
               FROM __obj o LEFT JOIN temp.__pages p ON p.name = CASE o.type WHEN 'IX' THEN '__i_' || o.parent || '_' || o.name ELSE '__k_' || o.name END WHERE o.type IN ('PK','UQ','IX')"),
            ("sys.sysobjects", "name sysname, id int, xtype char(2), uid smallint, parent_obj int, crdate datetime, type char(2)",
             @"SELECT name, id, type, 1, ifnull(parent,0), created, type FROM __obj WHERE type <> 'IX'"),
            ("sys.syscolumns", "name sysname, id int, xtype tinyint, length smallint, colid smallint, prec smallint, scale int, isnullable int",
             @"SELECT name, obj, sysid, maxlen, colid, prec, scale, nullable FROM __col"),
            ("sys.sql_logins", "name sysname, principal_id int, type char(1), type_desc nvarchar(60), is_disabled bit, create_date datetime, modify_date datetime, default_database_name sysname, default_language_name sysname, is_policy_checked bit, is_expiration_checked bit",
             "SELECT name, 256 + rowid, 'S', 'SQL_LOGIN', 0, created, created, dbname, language, 0, 0 FROM srv.__login"),
            // Database users: dbo, then those made by CREATE USER; roles aren't listed.
            ("sys.sysusers", "uid smallint, name sysname, createdate datetime, updatedate datetime, hasdbaccess int, islogin int, issqluser int, issqlrole int",
             "SELECT 1, 'dbo', NULL, NULL, 1, 1, 1, 0 UNION ALL SELECT 4 + rowid, name, created, created, 1, 1, 1, 0 FROM __user"),
            ("INFORMATION_SCHEMA.TABLES", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, TABLE_TYPE varchar(10)",
             @"SELECT tsql_db(), 'dbo', name, CASE type WHEN 'U' THEN 'BASE TABLE' ELSE 'VIEW' END FROM __obj WHERE type IN ('U','V')"),
            ("INFORMATION_SCHEMA.COLUMNS", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, COLUMN_NAME sysname, ORDINAL_POSITION int, COLUMN_DEFAULT nvarchar(4000), IS_NULLABLE varchar(3), DATA_TYPE nvarchar(128), CHARACTER_MAXIMUM_LENGTH int, CHARACTER_OCTET_LENGTH int, NUMERIC_PRECISION tinyint, NUMERIC_SCALE int, DATETIME_PRECISION smallint, COLLATION_NAME sysname",
             @"SELECT tsql_db(), 'dbo', o.name, c.name, c.colid, d.def, CASE c.nullable WHEN 1 THEN 'YES' ELSE 'NO' END, substr(c.type, 1, instr(c.type || '(', '(') - 1),
               CASE WHEN c.sysid IN (35,99,167,175,231,239,165,173) THEN CASE WHEN c.maxlen < 0 THEN -1 WHEN c.sysid IN (231,239) THEN c.maxlen / 2 ELSE c.maxlen END END,
               CASE WHEN c.sysid IN (35,99,167,175,231,239,165,173) THEN c.maxlen END,
               CASE WHEN c.sysid IN (48,52,56,59,60,62,106,108,122,127) THEN c.prec END, CASE WHEN c.sysid IN (48,52,56,60,106,108,122,127) THEN c.scale END,
               CASE WHEN c.sysid IN (40,41,42,43,58,61) THEN c.scale END, CASE WHEN c.sysid IN (35,99,167,175,231,239) THEN 'SQL_Latin1_General_CP1_CI_AS' END
               FROM __col c JOIN __obj o ON o.id = c.obj LEFT JOIN __obj d ON d.id = c.dflt WHERE o.type IN ('U','V')"),
            ("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "CONSTRAINT_CATALOG nvarchar(128), CONSTRAINT_SCHEMA nvarchar(128), CONSTRAINT_NAME sysname, TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, CONSTRAINT_TYPE varchar(11)",
             @"SELECT tsql_db(), 'dbo', c.name, tsql_db(), 'dbo', t.name, CASE c.type WHEN 'PK' THEN 'PRIMARY KEY' WHEN 'UQ' THEN 'UNIQUE' WHEN 'F' THEN 'FOREIGN KEY' ELSE 'CHECK' END
               FROM __obj c JOIN __obj t ON t.id = c.parent WHERE c.type IN ('PK','UQ','F','C')"),
            ("INFORMATION_SCHEMA.KEY_COLUMN_USAGE", "CONSTRAINT_CATALOG nvarchar(128), CONSTRAINT_SCHEMA nvarchar(128), CONSTRAINT_NAME sysname, TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, COLUMN_NAME sysname, ORDINAL_POSITION int",
             @"SELECT tsql_db(), 'dbo', c.name, tsql_db(), 'dbo', t.name, k.col, k.pos FROM __obj c JOIN __obj t ON t.id = c.parent JOIN __key k ON k.obj = c.id WHERE c.type IN ('PK','UQ','F')"),
            ("INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, COLUMN_NAME sysname, CONSTRAINT_CATALOG nvarchar(128), CONSTRAINT_SCHEMA nvarchar(128), CONSTRAINT_NAME sysname",
             @"SELECT tsql_db(), 'dbo', t.name, k.col, tsql_db(), 'dbo', c.name FROM __obj c JOIN __obj t ON t.id = c.parent JOIN __key k ON k.obj = c.id WHERE c.type IN ('PK','UQ','F')"),
            ("INFORMATION_SCHEMA.VIEWS", "TABLE_CATALOG nvarchar(128), TABLE_SCHEMA nvarchar(128), TABLE_NAME sysname, VIEW_DEFINITION nvarchar(4000)",
             @"SELECT tsql_db(), 'dbo', name, def FROM __obj WHERE type = 'V'"),
        };

        /// <summary>
        /// Several columns in Views are fixed values where SQL Server reports real ones.
        /// sys.indexes lists every key and index as NONCLUSTERED (type 2) with its __obj id as
        /// index_id, and has no heap or clustered row for a table. sys.dm_db_index_physical_stats
        /// always shows 0 fragmentation. sys.foreign_keys always shows 0 (NO_ACTION) for delete and
        /// update. sys.types shows 0 for every length, precision and scale. sys.databases shows no
        /// creation date and the SIMPLE recovery model for every database.
        /// </summary>
        static readonly Dictionary<string, TableInfo> viewInfo = Views.ToDictionary(v => v.Name, v =>
        {
            var t = new TableInfo { Name = v.Name, Kind = "S", SqlName = "temp.\"" + v.Name + "\"" };
            foreach (var c in v.Cols.Split(','))
            {
                var p = c.Trim().Split(' ', 2);
                t.Cols.Add(new ColInfo(p[0], SqlType.Parse(p[1])));
            }
            return t;
        }, StringComparer.OrdinalIgnoreCase);

        // The catalog view a name stands for: sys.x, INFORMATION_SCHEMA.x, and the old
        // sysobjects/syscolumns that need no schema.
        public static TableInfo View(string schema, string name)
        {
            if (string.IsNullOrEmpty(schema) || schema.Equals("dbo", StringComparison.OrdinalIgnoreCase))
            {
                if (name.Equals("sysobjects", StringComparison.OrdinalIgnoreCase) || name.Equals("syscolumns", StringComparison.OrdinalIgnoreCase) ||
                    name.Equals("sysdatabases", StringComparison.OrdinalIgnoreCase)) schema = "sys";
                else return null;
            }
            if (name.Equals("sysdatabases", StringComparison.OrdinalIgnoreCase)) name = "databases";
            return viewInfo.TryGetValue(schema + "." + name, out var t) ? t : null;
        }

        // The logins' table as a connection to database db names it: master's own connection finds it in its main
        // file, the others in master's file attached as srv.
        public static string LoginTable(string db) => (db.Equals("master", StringComparison.OrdinalIgnoreCase) ? "main" : "srv") + ".__login";

        // Sets up a fresh SQLite connection: master's logins, catalog tables, catalog views (temporary,
        // so they are never stored in the file) and the list of databases.
        public static void Prepare(SqliteConnection cn, string name)
        {
            // Every other database's connection attaches master's file as srv, where the logins are.
            if (!name.Equals("master", StringComparison.OrdinalIgnoreCase)) Exec(cn, "ATTACH DATABASE @f AS srv", ("@f", Db.Get("master").Path));
            string Srv(string sql) => sql.Replace("srv.__login", LoginTable(name));
            Exec(cn, "PRAGMA journal_mode=WAL; PRAGMA synchronous=NORMAL; PRAGMA busy_timeout=30000;" + Schema + Srv(Logins) +
                "CREATE TEMP TABLE __dbs(id INTEGER, name TEXT COLLATE TSQL); CREATE TEMP TABLE __procs(spid INTEGER, db TEXT COLLATE TSQL, login TEXT); CREATE TEMP TABLE __pages(name TEXT, pages INTEGER);");
            foreach (var v in Views)
            {
                var names = string.Join(", ", v.Cols.Split(',').Select(c => "\"" + c.Trim().Split(' ')[0] + "\""));
                Exec(cn, $"CREATE TEMP VIEW \"{v.Name}\"({names}) AS {Srv(v.Sql)}");
            }
        }

        public static void RefreshDatabases(SqliteConnection cn)
        {
            Exec(cn, "DELETE FROM temp.__dbs");
            var names = Db.Names();
            // Database ids come from each name's position in this list: master 1, tempdb 2, model
            // 3, msdb 4, then the .db files in name order. The four system names are listed
            // whether or not they have files. SQL Server keeps a database's id for good, but here
            // adding Alpha when Beta was the only user database moves Beta from 5 to 6 at the next
            // refresh.
            foreach (var n in new[] { "master", "tempdb", "model", "msdb" }.Concat(names.Where(n => !new[] { "master", "tempdb", "model", "msdb" }.Contains(n, StringComparer.OrdinalIgnoreCase))).Select((n, i) => (n, i)))
                Exec(cn, "INSERT INTO temp.__dbs VALUES (" + (n.i + 1) + ", '" + n.n.Replace("'", "''") + "')");
            Exec(cn, "DELETE FROM temp.__procs");
            // Only sessions that have a current database get a row. sys.sysprocesses then shows
            // just spid, dbid and loginame, where SQL Server's view has many more columns.
            foreach (var s in Session.Live().Where(s => s.DbName != null))
                Exec(cn, "INSERT INTO temp.__procs VALUES (@s, @d, @l)", ("@s", s.Spid), ("@d", s.DbName), ("@l", s.Login));
        }

        public static void Exec(SqliteConnection cn, string sql, params (string, object)[] ps)
        {
            using var cmd = cn.CreateCommand();
            cmd.CommandText = sql;
            foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
            cmd.ExecuteNonQuery();
        }

        public static object Scalar(SqliteConnection cn, string sql, params (string, object)[] ps)
        {
            using var cmd = cn.CreateCommand();
            cmd.CommandText = sql;
            foreach (var (n, v) in ps) cmd.Parameters.AddWithValue(n, v ?? DBNull.Value);
            var r = cmd.ExecuteScalar();
            return r is DBNull ? null : r;
        }

        // Reads a user table or view from the catalog tables; null when there is none.
        public static TableInfo Load(SqliteConnection cn, string name)
        {
            using var cmd = cn.CreateCommand();
            cmd.CommandText = @"SELECT o.id, o.type, o.name, c.colid, c.name, c.type, c.nullable, c.ident, c.seed, c.incr, c.dflt, d.def
                FROM __obj o LEFT JOIN __col c ON c.obj = o.id LEFT JOIN __obj d ON d.id = c.dflt WHERE o.name = @n AND o.type IN ('U','V') ORDER BY c.colid";
            cmd.Parameters.AddWithValue("@n", name);
            TableInfo t = null;
            using var r = cmd.ExecuteReader();
            while (r.Read())
            {
                t ??= new TableInfo { Id = r.GetInt64(0), Kind = r.GetString(1), Name = r.GetString(2), SqlName = Q(r.GetString(2)) };
                if (r.IsDBNull(3)) continue;
                t.Cols.Add(new ColInfo(r.GetString(4), SqlType.Parse(r.GetString(5)))
                {
                    ColId = r.GetInt32(3), Nullable = r.GetInt64(6) != 0, Identity = r.GetInt64(7) != 0, Seed = r.IsDBNull(8) ? 1 : r.GetInt64(8),
                    Incr = r.IsDBNull(9) ? 1 : r.GetInt64(9), DefaultId = r.IsDBNull(10) ? 0 : r.GetInt64(10), DefaultSql = r.IsDBNull(11) ? null : r.GetString(11)
                });
            }
            return t;
        }

        public static string Q(string id) => "\"" + id.Replace("\"", "\"\"") + "\"";

        public static long NewObject(SqliteConnection cn, string name, string type, long parent, string def = null, long refId = 0)
        {
            string now = Conv.DateText(DateTime.Now);
            Exec(cn, "INSERT INTO __obj(name, type, parent, ref, created, modified, def) VALUES (@n, @t, @p, @r, @c, @c, @d)",
                ("@n", name), ("@t", type), ("@p", parent == 0 ? null : (object)parent), ("@r", refId == 0 ? null : (object)refId), ("@c", now), ("@d", def));
            // Object ids are rowids of __obj, so each database file numbers its tables, views and
            // constraints 1, 2, 3 and on, unlike the large scattered object_id values of SQL
            // Server. An id freed by removing the highest row can be handed out again.
            return (long)Scalar(cn, "SELECT last_insert_rowid()");
        }

        public static void AddColumn(SqliteConnection cn, long obj, ColInfo c)
        {
            // column_id is one more than the object's highest existing colid. If a table's last
            // column (colid 5) loses its __col row, the next added column gets 5 again, whereas
            // SQL Server would give 6 and never reuses a column id; sys.tables.max_column_id_used
            // here also reports only the current highest.
            Exec(cn, @"INSERT INTO __col(obj, colid, name, type, sysid, maxlen, prec, scale, nullable, ident, seed, incr, dflt)
                VALUES (@o, (SELECT ifnull(max(colid),0)+1 FROM __col WHERE obj = @o), @n, @t, @s, @m, @p, @sc, @nu, @i, @se, @in, @d)",
                ("@o", obj), ("@n", c.Name), ("@t", c.Type.ToString()), ("@s", SysId(c.Type)), ("@m", MaxLen(c.Type)), ("@p", Prec(c.Type)),
                ("@sc", Scale(c.Type)), ("@nu", c.Nullable ? 1 : 0), ("@i", c.Identity ? 1 : 0), ("@se", c.Seed), ("@in", c.Incr), ("@d", c.DefaultId == 0 ? null : (object)c.DefaultId));
        }

        // Column definition in SQLite: only the affinity and the collation; NOT NULL, defaults
        // and identities are the stand-in's own work, since SQLite cannot alter them later.
        public static string SqliteColumn(ColInfo c) => Q(c.Name) + " " + c.Type.Affinity + (c.Type.IsStr ? " COLLATE TSQL" : "");

        public static string KeyIndexName(string constraint) => Q("__k_" + constraint);
    }
}
