// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// CREATE/ALTER/DROP of tables, constraints, indexes and views. Declared types, nullability,
// defaults, identities and constraint names live in the catalog tables; primary and unique keys
// are unique indexes; foreign keys and checks are kept as metadata.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    sealed partial class Session
    {
        /// <summary>
        /// Turns DDL into SQLite statements and keeps the __obj, __col and __key catalog rows in
        /// step with them, most changes inside a savepoint that ends with Touch. Temporary tables
        /// live only in the session's temps map, with ids from a counter shared by all sessions.
        /// Permanent tables get catalog ids. ALTER COLUMN rewrites every value through a conversion
        /// and rebuilds the table when the SQLite affinity or string kind changes. Renames and
        /// drops update the matching catalog rows.
        /// </summary>
        static long tempIds;

        static string Text(TSqlFragment f) =>
            string.Concat(f.ScriptTokenStream.Skip(f.FirstTokenIndex).Take(f.LastTokenIndex - f.FirstTokenIndex + 1).Select(t => t.Text)).Trim();

        static string AutoName(string prefix, string table, string col) =>
            prefix + "__" + Cut(table, 16) + (col == null ? "" : "__" + Cut(col, 8)) + "__" + Guid.NewGuid().ToString("N").Substring(0, 16).ToUpperInvariant();

        static string Cut(string s, int n) => s.Length > n ? s.Substring(0, n) : s;

        static TsqlException Exists(string name) => new TsqlException(2714, "There is already an object named '" + name + "' in the database.");

        ColInfo ColumnOf(ColumnDefinition cd, List<(ConstraintDefinition, string)> cons, HashSet<string> explicitNull)
        {
            // Computed columns throw here, though SQL Server supports them.
            if (cd.ComputedColumnExpression != null) throw NotSupported("computed column");
            if (cd.DataType == null) throw new TsqlException(173, "The definition for column '" + cd.ColumnIdentifier.Value + "' must include a data type.");
            var c = new ColInfo(cd.ColumnIdentifier.Value, TypeOf(cd.DataType, false));
            bool? nullable = null;
            foreach (var k in cd.Constraints)
            {
                if (k is NullableConstraintDefinition n) { nullable = n.Nullable; if (n.Nullable) explicitNull?.Add(c.Name); }
                else cons.Add((k, c.Name));
            }
            if (cd.IdentityOptions != null)
            {
                c.Identity = true;
                if (cd.IdentityOptions.IdentitySeed != null) c.Seed = (long)Conv.ToDecimal(Eval(cd.IdentityOptions.IdentitySeed, out _));
                if (cd.IdentityOptions.IdentityIncrement != null) c.Incr = (long)Conv.ToDecimal(Eval(cd.IdentityOptions.IdentityIncrement, out _));
                nullable = false;
            }
            c.Nullable = nullable ?? true;
            if (cd.DefaultConstraint != null) cons.Add((cd.DefaultConstraint, c.Name));
            return c;
        }

        void CreateTable(string name, TableDefinition def, bool variable)
        {
            bool temp = name.StartsWith("#") || variable;
            if (temp ? temps.ContainsKey(name) : ObjectId(name) != 0) throw Exists(name);
            if (name.Length > 128) throw new TsqlException(103, "The identifier that starts with '" + name.Substring(0, 128) + "' is too long. Maximum length is 128.");
            var t = new TableInfo { Name = name };
            var cons = new List<(ConstraintDefinition, string)>();
            var explicitNull = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (var cd in def.ColumnDefinitions)
            {
                var c = ColumnOf(cd, cons, explicitNull);
                if (t.Find(c.Name) != null) throw new TsqlException(2705, "Column names in each table must be unique. Column name '" + c.Name + "' in table '" + name + "' is specified more than once.");
                t.Cols.Add(c);
            }
            foreach (var tc in def.TableConstraints) cons.Add((tc, null));
            // Columns of a primary key declared with the table are NOT NULL unless declared NULL.
            foreach (var (k, col) in cons)
                if (k is UniqueConstraintDefinition u && u.IsPrimaryKey)
                    foreach (var n in col != null ? new[] { col } : u.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value))
                        if (t.Find(n) is ColInfo pc && !explicitNull.Contains(n)) pc.Nullable = false;
            CreateTableFrom(t, temp, cons);
        }

        TableInfo CreateTableFrom(TableInfo t, bool temp, List<(ConstraintDefinition, string)> cons = null)
        {
            string name = t.Name;
            if (temp ? temps.ContainsKey(name) : ObjectId(name) != 0) throw Exists(name);
            try
            {
                Savepoint(() =>
                {
                    if (temp) { t.Kind = "T"; t.SqlName = "temp." + Q(name); t.Id = System.Threading.Interlocked.Increment(ref tempIds); }
                    else { t.Kind = "U"; t.SqlName = Q(name); t.Id = Catalog.NewObject(cn, name, "U", 0); }
                    Exec("CREATE " + (temp ? "TEMP " : "") + "TABLE " + Q(name) + " (" + string.Join(", ", t.Cols.Select(Catalog.SqliteColumn)) + ")");
                    for (int i = 0; i < t.Cols.Count; i++)
                    {
                        t.Cols[i].ColId = i + 1;
                        if (!temp) Catalog.AddColumn(cn, t.Id, t.Cols[i]);
                    }
                    if (temp) temps[name] = t;
                    if (cons != null) foreach (var (k, col) in cons) AddConstraint(t, k, col);
                    Touch();
                });
            }
            catch { if (temp) temps.Remove(name); throw; }
            return t;
        }

        bool Empty(TableInfo t) => Catalog.Scalar(cn, "SELECT 1 FROM " + t.SqlName + " LIMIT 1") == null;

        List<string> KeyCols(long obj) => Rows("SELECT col FROM __key WHERE obj = " + obj + " ORDER BY pos").Select(r => (string)r[0]).ToList();

        void AddConstraint(TableInfo t, ConstraintDefinition k, string col)
        {
            bool temp = t.Kind == "T";
            switch (k)
            {
                case DefaultConstraintDefinition d:
                    {
                        string cname = col ?? d.Column?.Value;
                        var c = t.Find(cname ?? "") ?? throw new TsqlException(1752, "Column '" + cname + "' in table '" + t.Name + "' is invalid for creating a default constraint.");
                        if (c.DefaultSql != null) throw new TsqlException(1781, "Column already has a DEFAULT bound to it.");
                        c.DefaultSql = "(" + Text(d.Expression) + ")";
                        if (temp) return;
                        string name = d.ConstraintIdentifier?.Value ?? AutoName("DF", t.Name, c.Name);
                        if (ObjectId(name) != 0) throw Exists(name);
                        c.DefaultId = Catalog.NewObject(cn, name, "D", t.Id, c.DefaultSql);
                        Catalog.Exec(cn, "UPDATE __col SET dflt = @d WHERE obj = @o AND name = @n", ("@d", c.DefaultId), ("@o", t.Id), ("@n", c.Name));
                        return;
                    }
                case UniqueConstraintDefinition u:
                    {
                        var cols = col != null ? new List<string> { col } : u.Columns.Select(x => x.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
                        foreach (var n in cols)
                        {
                            var c = t.Find(n) ?? throw new TsqlException(1911, "Column name '" + n + "' does not exist in the target table or view.");
                            if (u.IsPrimaryKey && c.Nullable) throw new TsqlException(8111, "Cannot define PRIMARY KEY constraint on nullable column in table '" + t.Name + "'.");
                        }
                        string name = u.ConstraintIdentifier?.Value ?? AutoName(u.IsPrimaryKey ? "PK" : "UQ", t.Name, null);
                        if (temp)
                        {
                            Unique("temp." + Catalog.KeyIndexName(name + "_" + t.Id), t, cols, name);
                            return;
                        }
                        if (u.IsPrimaryKey && Catalog.Scalar(cn, "SELECT 1 FROM __obj WHERE parent = @p AND type = 'PK'", ("@p", t.Id)) != null)
                            throw new TsqlException(1779, "Table '" + t.Name + "' already has a primary key defined on it.");
                        if (ObjectId(name) != 0) throw Exists(name);
                        long id = Catalog.NewObject(cn, name, u.IsPrimaryKey ? "PK" : "UQ", t.Id);
                        for (int i = 0; i < cols.Count; i++) Catalog.Exec(cn, "INSERT INTO __key VALUES (@o, @p, @c, NULL)", ("@o", id), ("@p", i + 1), ("@c", t.Find(cols[i]).Name));
                        Unique(Catalog.KeyIndexName(name), t, cols, name);
                        return;
                    }
                case ForeignKeyConstraintDefinition f:
                    {
                        if (temp) { w.Info(1750, "Skipping FOREIGN KEY constraint definition for temporary table. FOREIGN KEY constraints are not enforced on local or global temporary tables.", 10); return; }
                        var cols = col != null ? new List<string> { col } : f.Columns.Select(i => i.Value).ToList();
                        foreach (var n in cols) if (t.Find(n) == null) throw new TsqlException(1769, "Foreign key references invalid column '" + n + "' in referencing table '" + t.Name + "'.");
                        string name = f.ConstraintIdentifier?.Value ?? AutoName("FK", t.Name, cols[0]);
                        string refName = f.ReferenceTableName.BaseIdentifier.Value;
                        var rt = refName.Equals(t.Name, StringComparison.OrdinalIgnoreCase) ? t : Catalog.Load(cn, refName);
                        if (rt == null || rt.Kind != "U") throw new TsqlException(1767, "Foreign key '" + name + "' references invalid table '" + refName + "'.");
                        var keys = Rows("SELECT id, type FROM __obj WHERE parent = " + rt.Id + " AND type IN ('PK','UQ')").Select(r => KeyCols((long)r[0]).Select(x => x.ToUpperInvariant()).OrderBy(x => x).ToList()).ToList();
                        var refCols = f.ReferencedTableColumns.Count > 0 ? f.ReferencedTableColumns.Select(i => i.Value).ToList()
                            : Rows("SELECT id FROM __obj WHERE parent = " + rt.Id + " AND type = 'PK'").Select(r => KeyCols((long)r[0])).FirstOrDefault() ?? new List<string>();
                        if (refCols.Count != cols.Count) throw new TsqlException(8139, "Number of referencing columns in foreign key differs from number of referenced columns, table '" + t.Name + "'.");
                        var want = refCols.Select(x => x.ToUpperInvariant()).OrderBy(x => x).ToList();
                        if (!keys.Any(kc => kc.SequenceEqual(want)))
                            throw new TsqlException(1776, "There are no primary or candidate keys in the referenced table '" + refName + "' that match the referencing column list in the foreign key '" + name + "'.");
                        if (ObjectId(name) != 0) throw Exists(name);
                        long id = Catalog.NewObject(cn, name, "F", t.Id, null, rt.Id);
                        for (int i = 0; i < cols.Count; i++)
                            Catalog.Exec(cn, "INSERT INTO __key VALUES (@o, @p, @c, @r)", ("@o", id), ("@p", i + 1), ("@c", t.Find(cols[i]).Name), ("@r", rt.Find(refCols[i])?.Name ?? refCols[i]));
                        return;
                    }
                case CheckConstraintDefinition ch:
                    {
                        // A CHECK constraint on a temporary table is dropped without any message,
                        // while SQL Server keeps and enforces it.
                        if (temp) return;
                        string name = ch.ConstraintIdentifier?.Value ?? AutoName("CK", t.Name, col);
                        if (ObjectId(name) != 0) throw Exists(name);
                        Catalog.NewObject(cn, name, "C", t.Id, "(" + Text(ch.CheckCondition) + ")");
                        return;
                    }
                default: throw NotSupported(k.GetType().Name);
            }
        }

        void Unique(string index, TableInfo t, List<string> cols, string name)
        {
            // A SQLite unique index lets many rows hold NULL in the key, while a SQL Server unique
            // index or constraint allows one NULL. The 1505 message also leaves out the duplicate
            // key value that SQL Server appends.
            try { Exec("CREATE UNIQUE INDEX " + index + " ON " + Q(t.Name) + " (" + string.Join(", ", cols.Select(Q)) + ")"); }
            catch (Microsoft.Data.Sqlite.SqliteException ex) when (ex.Message.Contains("UNIQUE"))
            {
                throw new TsqlException(1505, "The CREATE UNIQUE INDEX statement terminated because a duplicate key was found for the object name 'dbo." + t.Name + "' and the index name '" + name + "'.");
            }
        }

        void AlterAdd(AlterTableAddTableElementStatement at)
        {
            var t = UserTable(at.SchemaObjectName);
            if (t.Kind == "V") throw new TsqlException(4924, "'" + t.Name + "' is not a table.");
            Savepoint(() =>
            {
                var cons = new List<(ConstraintDefinition, string)>();
                var added = new List<(ColInfo c, bool withValues)>();
                foreach (var cd in at.Definition.ColumnDefinitions)
                {
                    var c = ColumnOf(cd, cons, null);
                    if (t.Find(c.Name) != null) throw new TsqlException(2705, "Column names in each table must be unique. Column name '" + c.Name + "' in table '" + t.Name + "' is specified more than once.");
                    if (!c.Nullable && cd.DefaultConstraint == null && !c.Identity && !Empty(t))
                        throw new TsqlException(4901, "ALTER TABLE only allows columns to be added that can contain nulls, or have a DEFAULT definition specified, or the column being added is an identity or timestamp column, or alternatively if none of the previous conditions are satisfied the table must be empty to allow addition of this column. Column '" + c.Name + "' cannot be added to non-empty table '" + t.Name + "' because it does not satisfy these conditions.");
                    Exec("ALTER TABLE " + t.SqlName + " ADD COLUMN " + Catalog.SqliteColumn(c));
                    c.ColId = t.Cols.Count == 0 ? 1 : t.Cols.Max(x => x.ColId) + 1;
                    if (t.Kind != "T") Catalog.AddColumn(cn, t.Id, c);
                    t.Cols.Add(c);
                    added.Add((c, cd.DefaultConstraint?.WithValues == true));
                }
                foreach (var tc in at.Definition.TableConstraints) cons.Add((tc, null));
                foreach (var (k, col) in cons) AddConstraint(t, k, col);
                foreach (var (c, withValues) in added)
                {
                    if (c.Identity)
                    {
                        PrimeIdentity(t, c);
                        NonQuery("UPDATE " + t.SqlName + " SET " + Q(c.Name) + " = tsql_ident(" + Lit(IdentKey(t)) + ", " + c.Seed + ", " + c.Incr + ")");
                    }
                    else if (c.DefaultSql != null && (!c.Nullable || withValues))
                    {
                        var d = DefaultExpr(c);
                        NonQuery("UPDATE " + t.SqlName + " SET " + Q(c.Name) + " = " + CvExpr(d.S, d.T, c, t, "UPDATE"));
                    }
                }
                Touch();
            });
        }

        void AlterColumn(AlterTableAlterColumnStatement ac)
        {
            var t = UserTable(ac.SchemaObjectName);
            string n = ac.ColumnIdentifier.Value;
            var c = t.Find(n) ?? throw new TsqlException(4924, "ALTER TABLE ALTER COLUMN failed because column '" + n + "' does not exist in table '" + t.Name + "'.");
            // An ALTER COLUMN without a data type (ADD or DROP ROWGUIDCOL, PERSISTED, NOT FOR
            // REPLICATION and the like) changes nothing here, whereas SQL Server applies it.
            if (ac.DataType == null) return;
            var nt = TypeOf(ac.DataType, false);
            bool nullable = ac.AlterTableAlterColumnOption != AlterTableAlterColumnOption.NotNull;
            Savepoint(() =>
            {
                var old = c.Type;
                var probe = new ColInfo(c.Name, nt) { Nullable = nullable };
                NonQuery("UPDATE " + t.SqlName + " SET " + Q(c.Name) + " = " + CvExpr(Q(c.Name), old, probe, t, "UPDATE"));
                c.Type = nt; c.Nullable = nullable;
                if (t.Kind != "T")
                {
                    Catalog.Exec(cn, "UPDATE __col SET type = @t, sysid = @s, maxlen = @m, prec = @p, scale = @sc, nullable = @nu WHERE obj = @o AND name = @n",
                        ("@t", nt.ToString()), ("@s", Catalog.SysId(nt)), ("@m", Catalog.MaxLen(nt)), ("@p", Catalog.Prec(nt)), ("@sc", Catalog.Scale(nt)),
                        ("@nu", nullable ? 1 : 0), ("@o", t.Id), ("@n", c.Name));
                    Catalog.Exec(cn, "UPDATE __obj SET modified = @m WHERE id = @o", ("@m", Conv.DateText(DateTime.Now)), ("@o", t.Id));
                }
                if (old.Affinity != nt.Affinity || old.IsStr != nt.IsStr) Rebuild(t);
                Touch();
            });
        }

        // SQLite cannot change a column's type: the table is copied into a new one.
        void Rebuild(TableInfo t)
        {
            string tmp = Q("__rebuild_" + t.Name), cols = string.Join(", ", t.Cols.Select(c => Q(c.Name)));
            Exec("PRAGMA legacy_alter_table=ON");
            Exec("CREATE " + (t.Kind == "T" ? "TEMP " : "") + "TABLE " + tmp + " (" + string.Join(", ", t.Cols.Select(Catalog.SqliteColumn)) + ")");
            Exec("INSERT INTO " + tmp + " (" + cols + ") SELECT " + cols + " FROM " + t.SqlName);
            Exec("DROP TABLE " + t.SqlName);
            Exec("ALTER TABLE " + tmp + " RENAME TO " + Q(t.Name));
            Exec("PRAGMA legacy_alter_table=OFF");
            if (t.Kind == "T") return;
            foreach (var r in Rows("SELECT id, name, type, def FROM __obj WHERE parent = " + t.Id + " AND type IN ('PK','UQ','IX')"))
            {
                var kc = KeyCols((long)r[0]);
                bool unique = (string)r[2] != "IX" || (r[3] as string) == "UNIQUE";
                string index = (string)r[2] == "IX" ? Q("__i_" + t.Id + "_" + r[1]) : Catalog.KeyIndexName((string)r[1]);
                Exec("CREATE " + (unique ? "UNIQUE " : "") + "INDEX " + index + " ON " + Q(t.Name) + " (" + string.Join(", ", kc.Select(Q)) + ")");
            }
        }

        void AlterDrop(AlterTableDropTableElementStatement ad)
        {
            var t = UserTable(ad.SchemaObjectName);
            Savepoint(() =>
            {
                foreach (var el in ad.AlterTableDropTableElements)
                {
                    string n = el.Name.Value;
                    if (el.TableElementType == TableElementType.Column)
                    {
                        var c = t.Find(n);
                        if (c == null)
                        {
                            if (el.IsIfExists) continue;
                            throw new TsqlException(4924, "ALTER TABLE DROP COLUMN failed because column '" + n + "' does not exist in table '" + t.Name + "'.");
                        }
                        if (t.Kind != "T")
                        {
                            // Only defaults, keys, indexes and foreign keys count as dependents,
                            // and nothing is checked on temporary tables. A CHECK constraint on
                            // the column does not stop the drop here, though in SQL Server it
                            // does, with error 5074.
                            var dep = Catalog.Scalar(cn, @"SELECT name FROM __obj WHERE (parent = @t AND (id = @d OR id IN (SELECT obj FROM __key WHERE col = @c)))
                                OR (type = 'F' AND ref = @t AND id IN (SELECT obj FROM __key WHERE refcol = @c)) LIMIT 1", ("@t", t.Id), ("@d", c.DefaultId), ("@c", c.Name)) as string;
                            if (dep != null) throw new TsqlException(5074, "The object '" + dep + "' is dependent on column '" + c.Name + "'.");
                        }
                        Exec("ALTER TABLE " + t.SqlName + " DROP COLUMN " + Q(c.Name));
                        if (t.Kind != "T") Catalog.Exec(cn, "DELETE FROM __col WHERE obj = @o AND name = @n", ("@o", t.Id), ("@n", c.Name));
                        t.Cols.Remove(c);
                    }
                    else if (el.TableElementType is TableElementType.Constraint or TableElementType.NotSpecified)
                    {
                        if (t.Kind == "T") throw NotSupported("DROP CONSTRAINT on a temporary table");
                        var o = Rows("SELECT id, type FROM __obj WHERE name = " + Lit(n) + " AND parent = " + t.Id + " AND type IN ('PK','UQ','F','D','C')").FirstOrDefault();
                        if (o == null)
                        {
                            if (el.IsIfExists) continue;
                            throw new TsqlException(3728, "'" + n + "' is not a constraint.");
                        }
                        long id = (long)o[0]; string type = (string)o[1];
                        if (type is "PK" or "UQ")
                        {
                            var mine = KeyCols(id).Select(x => x.ToUpperInvariant()).OrderBy(x => x).ToList();
                            foreach (var fk in Rows("SELECT o.id, o.name, p.name FROM __obj o JOIN __obj p ON p.id = o.parent WHERE o.type = 'F' AND o.ref = " + t.Id))
                            {
                                var refc = Rows("SELECT refcol FROM __key WHERE obj = " + fk[0]).Select(r => ((string)r[0]).ToUpperInvariant()).OrderBy(x => x).ToList();
                                if (refc.SequenceEqual(mine))
                                    throw new TsqlException(3725, "The constraint '" + n + "' is being referenced by table '" + fk[2] + "', foreign key constraint '" + fk[1] + "'.");
                            }
                            Exec("DROP INDEX IF EXISTS " + Catalog.KeyIndexName(n));
                        }
                        if (type == "D")
                        {
                            Catalog.Exec(cn, "UPDATE __col SET dflt = NULL WHERE dflt = @d", ("@d", id));
                            foreach (var c in t.Cols.Where(c => c.DefaultId == id)) { c.DefaultId = 0; c.DefaultSql = null; }
                        }
                        Catalog.Exec(cn, "DELETE FROM __key WHERE obj = @o", ("@o", id));
                        Catalog.Exec(cn, "DELETE FROM __obj WHERE id = @o", ("@o", id));
                    }
                    else throw NotSupported("DROP " + el.TableElementType);
                }
                Touch();
            });
        }

        void DropTable(SchemaObjectName o, bool ifExists)
        {
            string name = o.BaseIdentifier.Value;
            if (name.StartsWith("#"))
            {
                if (!temps.ContainsKey(name)) { if (ifExists) return; throw new TsqlException(3701, "Cannot drop the table '" + name + "', because it does not exist or you do not have permission."); }
                Exec("DROP TABLE temp." + Q(name));
                temps.Remove(name);
                return;
            }
            var t = Catalog.Load(cn, name);
            if (t == null || t.Kind != "U") { if (ifExists) return; throw new TsqlException(3701, "Cannot drop the table '" + name + "', because it does not exist or you do not have permission."); }
            var fk = Catalog.Scalar(cn, "SELECT name FROM __obj WHERE type = 'F' AND ref = @t AND parent <> @t", ("@t", t.Id));
            if (fk != null) throw new TsqlException(3726, "Could not drop object '" + t.Name + "' because it is referenced by a FOREIGN KEY constraint.");
            Savepoint(() =>
            {
                Exec("DROP TABLE " + Q(t.Name));
                DropMeta(t.Id);
                lock (db.Identity) db.Identity.Remove(t.Name);
                Touch();
            });
        }

        void DropMeta(long id)
        {
            Catalog.Exec(cn, "DELETE FROM __key WHERE obj IN (SELECT id FROM __obj WHERE id = @i OR parent = @i)", ("@i", id));
            Catalog.Exec(cn, "DELETE FROM __col WHERE obj = @i", ("@i", id));
            Catalog.Exec(cn, "DELETE FROM __obj WHERE id = @i OR parent = @i", ("@i", id));
        }

        void CreateIndex(CreateIndexStatement ci)
        {
            var t = UserTable(ci.OnName);
            string name = ci.Name.Value;
            // Only the column names are taken. Sort order, INCLUDE columns, a WHERE filter,
            // CLUSTERED and index options are ignored, though SQL Server applies them.
            var cols = ci.Columns.Select(c => c.Column.MultiPartIdentifier.Identifiers.Last().Value).ToList();
            foreach (var n in cols) if (t.Find(n) == null) throw new TsqlException(1911, "Column name '" + n + "' does not exist in the target table or view.");
            if (t.Kind == "T") { Exec("CREATE " + (ci.Unique ? "UNIQUE " : "") + "INDEX temp." + Q("__i_" + t.Id + "_" + name) + " ON " + Q(t.Name) + " (" + string.Join(", ", cols.Select(Q)) + ")"); return; }
            if (Catalog.Scalar(cn, "SELECT 1 FROM __obj WHERE name = @n AND parent = @p AND type IN ('IX','PK','UQ')", ("@n", name), ("@p", t.Id)) != null)
                throw new TsqlException(1913, "The operation failed because an index or statistics with name '" + name + "' already exists on table 'dbo." + t.Name + "'.");
            Savepoint(() =>
            {
                long id = Catalog.NewObject(cn, name, "IX", t.Id, ci.Unique ? "UNIQUE" : null);
                for (int i = 0; i < cols.Count; i++) Catalog.Exec(cn, "INSERT INTO __key VALUES (@o, @p, @c, NULL)", ("@o", id), ("@p", i + 1), ("@c", t.Find(cols[i]).Name));
                if (ci.Unique) Unique(Q("__i_" + t.Id + "_" + name), t, cols, name);
                else Exec("CREATE INDEX " + Q("__i_" + t.Id + "_" + name) + " ON " + Q(t.Name) + " (" + string.Join(", ", cols.Select(Q)) + ")");
                Touch();
            });
        }

        void DropIndex(DropIndexStatement di)
        {
            foreach (var cl in di.DropIndexClauses)
            {
                // The older table.index form of DROP INDEX throws here, but SQL Server still
                // accepts it.
                if (!(cl is DropIndexClause d)) throw NotSupported("DROP INDEX table.index");
                var t = UserTable(d.Object);
                string name = d.Index.Value;
                // Only indexes made by CREATE INDEX are found. Naming a key constraint's index
                // therefore gives the does-not-exist error instead of SQL Server's refusal to drop
                // an index that enforces a PRIMARY KEY or UNIQUE constraint.
                var id = Catalog.Scalar(cn, "SELECT id FROM __obj WHERE name = @n AND parent = @p AND type = 'IX'", ("@n", name), ("@p", t.Id));
                if (id == null)
                {
                    if (di.IsIfExists) continue;
                    throw new TsqlException(3701, "Cannot drop the index 'dbo." + t.Name + "." + name + "', because it does not exist or you do not have permission.");
                }
                Savepoint(() =>
                {
                    Exec("DROP INDEX IF EXISTS " + Q("__i_" + t.Id + "_" + name));
                    DropMeta((long)id);
                    Touch();
                });
            }
        }

        void CreateView(SchemaObjectName on, IList<Identifier> columns, SelectStatement sel, bool alter, TSqlStatement stmt)
        {
            string name = on.BaseIdentifier.Value;
            var old = Catalog.Load(cn, name);
            if (alter && (old == null || old.Kind != "V")) throw new TsqlException(208, "Invalid object name '" + name + "'.");
            if (!alter && ObjectId(name) != 0) throw Exists(name);
            string with = Ctes(sel.WithCtesAndXmlNamespaces);
            var q = tx.Query(sel.QueryExpression, null);
            var names = columns.Count > 0 ? columns.Select(c => c.Value).ToList() : q.Cols.Select(c => c.Name).ToList();
            int empty = names.FindIndex(n => n == "");
            if (empty >= 0) throw new TsqlException(4511, "Create View or Function failed because no column name was specified for column " + (empty + 1) + ".");
            if (names.Count != q.Cols.Count) throw new TsqlException(8159, "'" + name + "' has fewer columns than were specified in the column list.");
            Savepoint(() =>
            {
                if (old != null) { Exec("DROP VIEW " + Q(name)); DropMeta(old.Id); }
                long id = Catalog.NewObject(cn, name, "V", 0, Text(stmt));
                for (int i = 0; i < names.Count; i++) Catalog.AddColumn(cn, id, new ColInfo(names[i], q.Cols[i].Type.IsNull ? SqlType.Int : q.Cols[i].Type));
                Exec("CREATE VIEW " + Q(name) + " (" + string.Join(", ", names.Select(Q)) + ") AS " + with + q.Sql);
                Touch();
            });
        }

        void DropObject(SchemaObjectName o, string type, bool ifExists)
        {
            string name = o.BaseIdentifier.Value;
            var id = Catalog.Scalar(cn, "SELECT id FROM __obj WHERE name = @n AND type = @t", ("@n", name), ("@t", type));
            if (id == null)
            {
                if (ifExists) return;
                throw new TsqlException(3701, "Cannot drop the view '" + name + "', because it does not exist or you do not have permission.");
            }
            Savepoint(() => { Exec("DROP VIEW IF EXISTS " + Q(name)); DropMeta((long)id); Touch(); });
        }

        void Rename(string obj, string newName, string kind)
        {
            bool column = kind != null ? kind.Equals("COLUMN", StringComparison.OrdinalIgnoreCase) : false;
            var parts = obj.Split('.').Select(p => p.Trim().TrimStart('[').TrimEnd(']')).ToList();
            if (column)
            {
                if (parts.Count < 2) throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.");
                var t = Catalog.Load(cn, parts[parts.Count - 2]);
                var c = t?.Find(parts.Last()) ?? throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (COLUMN) is wrong.");
                if (t.Find(newName) != null) throw new TsqlException(15335, "Error: The new name '" + newName + "' is already in use as a COLUMN name and would cause a duplicate that is not permitted.");
                Savepoint(() =>
                {
                    Exec("ALTER TABLE " + Q(t.Name) + " RENAME COLUMN " + Q(c.Name) + " TO " + Q(newName));
                    Catalog.Exec(cn, "UPDATE __col SET name = @n WHERE obj = @o AND name = @c", ("@n", newName), ("@o", t.Id), ("@c", c.Name));
                    Catalog.Exec(cn, "UPDATE __key SET col = @n WHERE col = @c AND obj IN (SELECT id FROM __obj WHERE parent = @o)", ("@n", newName), ("@o", t.Id), ("@c", c.Name));
                    Catalog.Exec(cn, "UPDATE __key SET refcol = @n WHERE refcol = @c AND obj IN (SELECT id FROM __obj WHERE ref = @o)", ("@n", newName), ("@o", t.Id), ("@c", c.Name));
                    Touch();
                });
            }
            else
            {
                // Indexes are left out of this lookup. As a result, sp_rename with the INDEX
                // object type finds nothing and throws 15248, while SQL Server renames the index.
                var o = Rows("SELECT id, type, parent FROM __obj WHERE name = " + Lit(parts.Last()) + " AND type <> 'IX'").FirstOrDefault()
                    ?? throw new TsqlException(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (OBJECT) is wrong.");
                if (ObjectId(newName) != 0) throw new TsqlException(15335, "Error: The new name '" + newName + "' is already in use as a OBJECT name and would cause a duplicate that is not permitted.");
                string type = (string)o[1];
                // Renaming a view throws here, though SQL Server allows it.
                if (type is "V") throw NotSupported("sp_rename of a view");
                Savepoint(() =>
                {
                    if (type == "U") Exec("ALTER TABLE " + Q(parts.Last()) + " RENAME TO " + Q(newName));
                    if (type is "PK" or "UQ")
                    {
                        var t = Rows("SELECT name FROM __obj WHERE id = " + o[2]).First()[0] as string;
                        Exec("DROP INDEX IF EXISTS " + Catalog.KeyIndexName(parts.Last()));
                        Exec("CREATE UNIQUE INDEX " + Catalog.KeyIndexName(newName) + " ON " + Q(t) + " (" + string.Join(", ", KeyCols((long)o[0]).Select(Q)) + ")");
                    }
                    Catalog.Exec(cn, "UPDATE __obj SET name = @n WHERE id = @o", ("@n", newName), ("@o", o[0]));
                    Touch();
                });
            }
            w.Info(15477, "Caution: Changing any part of an object name could break scripts and stored procedures.", 10);
        }
    }
}
