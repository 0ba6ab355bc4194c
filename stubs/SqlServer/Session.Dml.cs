// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// SELECT, INSERT, UPDATE, DELETE and EXEC: rewritten for SQLite where it differs (UPDATE/DELETE
// with FROM and TOP, column defaults, identities, NOT NULL and type checks on assignment).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    sealed partial class Session
    {
        static TsqlException NotSupported(string what) => new TsqlException(40517, "Keyword or statement option '" + what + "' is not supported in this version of SQL Server.");

        string Ctes(WithCtesAndXmlNamespaces with)
        {
            if (with == null) return "";
            var parts = new List<string>();
            foreach (var c in with.CommonTableExpressions)
            {
                string name = c.ExpressionName.Value;
                var q = tx.Query(c.QueryExpression, null);
                var names = c.Columns.Count > 0 ? c.Columns.Select(i => i.Value).ToList() : q.Cols.Select(x => x.Name).ToList();
                parts.Add(Q(name) + "(" + string.Join(", ", names.Select(Q)) + ") AS (" + q.Sql + ")");
                ctes[name] = new TableInfo { Name = name, Kind = "C", SqlName = Q(name), Cols = names.Select((n, i) => new ColInfo(n, q.Cols[i].Type)).ToList() };
            }
            return "WITH " + string.Join(", ", parts) + " ";
        }

        void Select(SelectStatement sel)
        {
            string with = Ctes(sel.WithCtesAndXmlNamespaces);
            if (sel.QueryExpression is QuerySpecification qs && qs.SelectElements.Any(e => e is SelectSetVariable))
            {
                if (!qs.SelectElements.All(e => e is SelectSetVariable))
                    throw new TsqlException(141, "A SELECT statement that assigns a value to a variable must not be combined with data-retrieval operations.");
                var sets = qs.SelectElements.Cast<SelectSetVariable>().ToList();
                foreach (var sv in sets)
                    if (!vars.ContainsKey(sv.Variable.Name)) throw new TsqlException(137, "Must declare the scalar variable \"" + sv.Variable.Name + "\".");
                var q = tx.Query(qs, null);
                var rows = Rows(with + q.Sql);
                foreach (var row in rows)
                    for (int i = 0; i < sets.Count; i++)
                    {
                        var v = vars[sets[i].Variable.Name];
                        object val = row[i];
                        if (sets[i].AssignmentKind != AssignmentKind.Equals) { val = Compound(v, val, q.Cols[i].Type, sets[i].AssignmentKind); v.Value = Conv.To(val, v.Type, v.Type); }
                        else v.Value = Conv.To(val, v.Type, q.Cols[i].Type);
                    }
                rowCount = rows.Count;
                return;
            }
            if (sel.Into != null) { SelectInto(sel, with); return; }
            var qo = tx.Query(sel.QueryExpression, null);
            var data = Rows(with + qo.Sql);
            w.Result(qo.Cols, data);
            rowCount = data.Count;
            w.Done(noCount ? 0 : TokenWriter.DoneCount, 0xC1, data.Count, inProc ? TokenWriter.DoneInProc : TokenWriter.DoneToken, true);
        }

        void SelectInto(SelectStatement sel, string with)
        {
            var q = tx.Query(sel.QueryExpression, null);
            string name = sel.Into.BaseIdentifier.Value;
            if (q.Cols.Any(c => c.Name == ""))
                throw new TsqlException(1038, "An object or column name is missing or empty. For SELECT INTO statements, verify each column has a name.");
            var def = new TableInfo { Name = name, Cols = q.Cols.Select(c => new ColInfo(c.Name, c.Type.IsNull ? SqlType.Int : c.Type)).ToList() };
            var t = CreateTableFrom(def, name.StartsWith("#"));
            Count(NonQuery(with + "INSERT INTO " + t.SqlName + " " + q.Sql), 0xC1);
        }

        TableInfo TargetTable(TableReference r)
        {
            switch (r)
            {
                case NamedTableReference nt: return UserTable(nt.SchemaObject);
                case VariableTableReference vt:
                    if (temps.TryGetValue(vt.Variable.Name, out var t)) return t;
                    throw new TsqlException(1087, "Must declare the table variable \"" + vt.Variable.Name + "\".");
                default: throw NotSupported(r.GetType().Name);
            }
        }

        static string TargetName(TableReference r) => r switch
        {
            NamedTableReference nt => nt.SchemaObject.BaseIdentifier.Value,
            VariableTableReference vt => vt.Variable.Name,
            _ => throw NotSupported(r.GetType().Name)
        };

        static string CvExpr(string v, SqlType src, ColInfo c, TableInfo t, string op) =>
            "tsql_cv(" + v + ", " + Lit(c.Type.ToString()) + ", " + (c.Nullable ? 0 : 1) + ", " + Lit(c.Name) + ", " + Lit(t.Name) + ", " + Lit(op) + ", " + Lit(src.ToString()) + ")";

        readonly Dictionary<string, ScalarExpression> defaults = new Dictionary<string, ScalarExpression>();

        // A column default, stored as SQL Server shows it ("(getdate())", "('')"), as an expression.
        X DefaultExpr(ColInfo c)
        {
            if (c.DefaultSql == null) return new X("NULL", SqlType.Null);
            if (!defaults.TryGetValue(c.DefaultSql, out var e))
            {
                IList<ParseError> errs;
                lock (parser) e = parser.ParseExpression(new System.IO.StringReader(c.DefaultSql), out errs);
                if (errs.Count > 0) throw new TsqlException(102, "Incorrect syntax near '" + c.DefaultSql + "'.");
                defaults[c.DefaultSql] = e;
            }
            return tx.Expr(e, new Scope(null));
        }

        long Insert(InsertSpecification spec, WithCtesAndXmlNamespaces with)
        {
            string cte = Ctes(with);
            // OUTPUT and OUTPUT INTO throw error 40517 in this stub, here and in Update and
            // Delete, unlike SQL Server, which returns or stores the affected rows.
            if (spec.OutputClause != null || spec.OutputIntoClause != null) throw NotSupported("OUTPUT");
            var t = TargetTable(spec.Target);
            // Inserting into a view throws in this stub, unlike SQL Server, which accepts INSERT
            // into an updatable view.
            if (t.Kind == "V") throw NotSupported("INSERT INTO view");
            bool identIns = identityInsert.Contains(t.Name);
            var cols = spec.Columns.Count > 0
                ? spec.Columns.Select(c => { string n = c.MultiPartIdentifier.Identifiers.Last().Value; return t.Find(n) ?? throw new TsqlException(207, "Invalid column name '" + n + "'."); }).ToList()
                : t.Cols.Where(c => !c.Identity || identIns).ToList();
            var dup = cols.GroupBy(c => c.Name, StringComparer.OrdinalIgnoreCase).FirstOrDefault(g => g.Count() > 1);
            if (dup != null) throw new TsqlException(264, "The column name '" + dup.Key + "' is specified more than once in the SET clause or column list of an INSERT. A column cannot be assigned more than one value in the same clause.");
            var idc = cols.FirstOrDefault(c => c.Identity);
            if (idc != null && !identIns)
                throw new TsqlException(544, "Cannot insert explicit value for identity column in table '" + t.Name + "' when IDENTITY_INSERT is set to OFF.");
            string source = null;
            var srcTypes = new List<SqlType>();
            switch (spec.InsertSource)
            {
                case ValuesInsertSource vs when vs.IsDefaultValues: cols = new List<ColInfo>(); break;
                case ValuesInsertSource vs:
                    {
                        var rows = new List<string>();
                        foreach (var rv in vs.RowValues)
                        {
                            if (rv.ColumnValues.Count != cols.Count)
                                throw rv.ColumnValues.Count < cols.Count
                                    ? new TsqlException(109, "There are more columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.")
                                    : new TsqlException(110, "There are fewer columns in the INSERT statement than values specified in the VALUES clause. The number of values in the VALUES clause must match the number of columns specified in the INSERT statement.");
                            var xs = rv.ColumnValues.Select((v, i) => v is DefaultLiteral ? DefaultExpr(cols[i]) : tx.Expr(v, new Scope(null))).ToList();
                            if (srcTypes.Count == 0) srcTypes = xs.Select(x => x.T).ToList();
                            rows.Add("(" + string.Join(", ", xs.Select(x => x.S)) + ")");
                        }
                        source = "VALUES " + string.Join(", ", rows);
                        break;
                    }
                case SelectInsertSource ss:
                    {
                        var q = tx.Query(ss.Select, null);
                        if (q.Cols.Count != cols.Count)
                            throw new TsqlException(121, "The select list for the INSERT statement contains " + (q.Cols.Count < cols.Count ? "fewer" : "more") + " items than the insert list. The number of SELECT values must match the number of INSERT columns.");
                        srcTypes = q.Cols.Select(c => c.Type).ToList();
                        source = q.Sql;
                        break;
                    }
                // INSERT ... EXEC throws in this stub, unlike SQL Server, which inserts the result
                // set of the executed procedure or batch.
                default: throw NotSupported("INSERT ... EXEC");
            }
            var names = new List<string>();
            var exprs = new List<string>();
            for (int i = 0; i < cols.Count; i++)
            {
                names.Add(Q(cols[i].Name));
                exprs.Add(CvExpr("\"__v\".\"c" + i + "\"", srcTypes[i], cols[i], t, "INSERT"));
            }
            foreach (var c in t.Cols.Where(c => !cols.Contains(c)))
            {
                if (c.Identity)
                {
                    PrimeIdentity(t, c);
                    names.Add(Q(c.Name));
                    exprs.Add("tsql_ident(" + Lit(IdentKey(t)) + ", " + c.Seed + ", " + c.Incr + ")");
                }
                else if (c.DefaultSql != null || !c.Nullable)
                {
                    var d = DefaultExpr(c);
                    names.Add(Q(c.Name));
                    exprs.Add(CvExpr(d.S, d.T, c, t, "INSERT"));
                }
            }
            string sql;
            if (names.Count == 0) sql = cte + "INSERT INTO " + t.SqlName + " DEFAULT VALUES";
            else if (source == null) sql = cte + "INSERT INTO " + t.SqlName + " (" + string.Join(", ", names) + ") SELECT " + string.Join(", ", exprs);
            else
                sql = (cte == "" ? "WITH " : cte.TrimEnd() + ", ") + "\"__v\"(" + string.Join(", ", cols.Select((c, i) => "\"c" + i + "\"")) + ") AS (" + source + ") INSERT INTO " + t.SqlName +
                      " (" + string.Join(", ", names) + ") SELECT " + string.Join(", ", exprs) + " FROM \"__v\"";
            long n = NonQuery(sql);
            if (idc != null)
            {
                var max = Catalog.Scalar(cn, "SELECT max(" + Q(idc.Name) + ") FROM " + t.SqlName);
                if (max != null) lock (db.Identity) { string k = IdentKey(t); long m = Convert.ToInt64(max); if (!db.Identity.TryGetValue(k, out long cur) || cur < m) db.Identity[k] = m; }
            }
            return n;
        }

        List<string> Sets(IList<SetClause> clauses, TableInfo t, Scope sc)
        {
            var list = new List<string>();
            foreach (var cl in clauses)
            {
                // Assigning a variable in an UPDATE SET clause, as in SET @v = col or SET @v = col
                // = expr, throws in this stub, unlike SQL Server, which allows it.
                if (!(cl is AssignmentSetClause a) || a.Variable != null || a.Column == null) throw NotSupported("SET @variable in UPDATE");
                string n = a.Column.MultiPartIdentifier.Identifiers.Last().Value;
                var c = t.Find(n) ?? throw new TsqlException(207, "Invalid column name '" + n + "'.");
                if (c.Identity) throw new TsqlException(8102, "Cannot update identity column '" + c.Name + "'.");
                X v = a.NewValue is DefaultLiteral ? DefaultExpr(c) : tx.Expr(a.NewValue, sc);
                if (a.AssignmentKind != AssignmentKind.Equals)
                {
                    string op = a.AssignmentKind switch
                    {
                        AssignmentKind.AddEquals => c.Type.IsStr ? "||" : "+", AssignmentKind.SubtractEquals => "-", AssignmentKind.MultiplyEquals => "*",
                        AssignmentKind.DivideEquals => "/", AssignmentKind.ModEquals => "%", _ => throw NotSupported(a.AssignmentKind.ToString())
                    };
                    v = new X("(" + Q(c.Name) + " " + op + " " + v.S + ")", c.Type);
                }
                list.Add(Q(c.Name) + " = " + CvExpr(v.S, v.T, c, t, "UPDATE"));
            }
            return list;
        }

        // Looks for the statement's target among the FROM sources (UPDATE A ... FROM TB A JOIN ...).
        (Scope, string, Src) FromWithTarget(FromClause from, string target)
        {
            var sc = new Scope(null);
            string sql = string.Join(", ", from.TableReferences.Select(r => tx.From(r, sc)));
            var key = sc.Srcs.FirstOrDefault(s => s.Alias.Equals(target, StringComparison.OrdinalIgnoreCase) && s.T.Kind is "U" or "T");
            return (sc, sql, key);
        }

        long Update(UpdateSpecification spec, WithCtesAndXmlNamespaces with)
        {
            string cte = Ctes(with);
            if (spec.OutputClause != null || spec.OutputIntoClause != null) throw NotSupported("OUTPUT");
            // WHERE CURRENT OF a cursor throws in this stub, here and in Delete, unlike SQL
            // Server, which updates or deletes the row the cursor is on.
            if (spec.WhereClause?.Cursor != null) throw NotSupported("WHERE CURRENT OF");
            string target = TargetName(spec.Target);
            string top = spec.TopRowFilter == null ? "" : tx.Top(spec.TopRowFilter, new Scope(null));
            if (spec.FromClause != null)
            {
                var (sc, from, key) = FromWithTarget(spec.FromClause, target);
                if (key != null)
                {
                    var sets = Sets(spec.SetClauses, key.T, sc);
                    string where = spec.WhereClause == null ? "1" : tx.Bool(spec.WhereClause.SearchCondition, sc);
                    string keyRef = Q(key.Alias) + ".rowid", sub = " FROM " + from + " WHERE (" + where + ")";
                    return NonQuery(cte + "UPDATE " + key.T.SqlName + " AS \"__u\" SET " +
                        string.Join(", ", sets.Select(s => { int i = s.IndexOf(" = "); return s.Substring(0, i) + " = (SELECT " + s.Substring(i + 3) + sub + " AND " + keyRef + " = \"__u\".rowid LIMIT 1)"; })) +
                        " WHERE \"__u\".rowid IN (SELECT " + keyRef + sub + top + ")");
                }
            }
            var t = TargetTable(spec.Target);
            var ts = new Scope(null);
            ts.Srcs.Add(new Src { Alias = t.Kind == "T" ? t.Name : target, T = t });
            var fsc = new Scope(ts);
            string fsql = spec.FromClause == null ? null : string.Join(", ", spec.FromClause.TableReferences.Select(r => tx.From(r, fsc)));
            var sets2 = Sets(spec.SetClauses, t, fsql == null ? ts : fsc);
            string w2 = spec.WhereClause == null ? null : tx.Bool(spec.WhereClause.SearchCondition, fsql == null ? ts : fsc);
            string upd = cte + "UPDATE " + t.SqlName + (t.Kind == "T" ? "" : " AS " + Q(target)) + " SET ";
            if (fsql == null)
                return NonQuery(upd + string.Join(", ", sets2) + (top != "" ? " WHERE rowid IN (SELECT rowid FROM " + t.SqlName + " AS " + Q(target) + (w2 == null ? "" : " WHERE " + w2) + top + ")" : w2 == null ? "" : " WHERE " + w2));
            string fromWhere = " FROM " + fsql + (w2 == null ? "" : " WHERE " + w2);
            return NonQuery(upd + string.Join(", ", sets2.Select(s => { int i = s.IndexOf(" = "); return s.Substring(0, i) + " = (SELECT " + s.Substring(i + 3) + fromWhere + " LIMIT 1)"; })) +
                " WHERE EXISTS (SELECT 1" + fromWhere + ")" + (top != "" ? " AND rowid IN (SELECT rowid FROM " + t.SqlName + top + ")" : ""));
        }

        long Delete(DeleteSpecification spec, WithCtesAndXmlNamespaces with)
        {
            string cte = Ctes(with);
            if (spec.OutputClause != null || spec.OutputIntoClause != null) throw NotSupported("OUTPUT");
            if (spec.WhereClause?.Cursor != null) throw NotSupported("WHERE CURRENT OF");
            string target = TargetName(spec.Target);
            string top = spec.TopRowFilter == null ? "" : tx.Top(spec.TopRowFilter, new Scope(null));
            if (spec.FromClause != null)
            {
                var (sc, from, key) = FromWithTarget(spec.FromClause, target);
                if (key != null)
                {
                    string where = spec.WhereClause == null ? "" : " WHERE " + tx.Bool(spec.WhereClause.SearchCondition, sc);
                    return NonQuery(cte + "DELETE FROM " + key.T.SqlName + " WHERE rowid IN (SELECT " + Q(key.Alias) + ".rowid FROM " + from + where + top + ")");
                }
            }
            var t = TargetTable(spec.Target);
            // Deleting from a view throws in this stub, unlike SQL Server, which deletes through
            // an updatable view.
            if (t.Kind == "V") throw NotSupported("DELETE FROM view");
            var ts = new Scope(null);
            string alias = t.Kind == "T" ? t.Name : target;
            ts.Srcs.Add(new Src { Alias = alias, T = t });
            var fsc = new Scope(ts);
            string fsql = spec.FromClause == null ? null : string.Join(", ", spec.FromClause.TableReferences.Select(r => tx.From(r, fsc)));
            string w2 = spec.WhereClause == null ? null : tx.Bool(spec.WhereClause.SearchCondition, fsql == null ? ts : fsc);
            string del = cte + "DELETE FROM " + t.SqlName + (t.Kind == "T" ? "" : " AS " + Q(alias));
            if (fsql != null) w2 = "EXISTS (SELECT 1 FROM " + fsql + (w2 == null ? "" : " WHERE " + w2) + ")";
            if (top != "") return NonQuery(del + " WHERE rowid IN (SELECT rowid FROM " + t.SqlName + " AS " + Q(alias) + (w2 == null ? "" : " WHERE " + w2) + top + ")");
            return NonQuery(del + (w2 == null ? "" : " WHERE " + w2));
        }

        // ---------- EXEC ----------

        void Execute(ExecuteSpecification spec)
        {
            switch (spec.ExecutableEntity)
            {
                case ExecutableStringList sl:
                    RunDynamic(string.Concat(sl.Strings.Select(e => Conv.ToText(Eval(e, out var t), t))), null, null);
                    break;
                case ExecutableProcedureReference pr when pr.ProcedureReference?.ProcedureReference != null:
                    {
                        string name = pr.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value;
                        var args = pr.Parameters;
                        switch (name.ToLowerInvariant())
                        {
                            case "sp_executesql": ExecuteSql(args); break;
                            case "sp_sqlexec": RunDynamic(args.Count == 0 ? "" : Conv.ToText(Eval(args[0].ParameterValue, out var xt), xt) ?? "", null, null); break;
                            case "sp_addrolemember": AddRoleMember(args); break;
                            case "sp_rename":
                                {
                                    var vals = args.Select(a => Conv.ToText(Eval(a.ParameterValue, out var t), t)).ToList();
                                    // With fewer than two arguments this stub fails with an index
                                    // error, unlike SQL Server, which reports error 201 for the
                                    // missing @newname parameter.
                                    Rename(vals[0], vals[1], vals.Count > 2 ? vals[2] : null);
                                    break;
                                }
                            // Only sp_executesql, sp_sqlexec, sp_addrolemember and sp_rename run
                            // in this stub. Any other name gives error 2812, including other
                            // system procedures such as sp_help, whereas SQL Server runs any
                            // procedure that exists.
                            default: throw new TsqlException(2812, "Could not find stored procedure '" + name + "'.");
                        }
                        break;
                    }
                // Other EXEC forms, such as EXEC @procvar with the procedure name held in a
                // variable, throw in this stub, whereas SQL Server runs them.
                default: throw NotSupported("EXEC");
            }
        }

        static readonly Regex ParamDecl = new Regex(@"(@[\w@#$]+)\s+(?:AS\s+)?([\w]+\s*(?:\(\s*(?:max|\d+)\s*(?:,\s*\d+\s*)?\))?)(?:\s*=\s*[^,]+?)?(\s+OUT(?:PUT)?)?\s*(?:,|$)", RegexOptions.IgnoreCase);

        void ExecuteSql(IList<ExecuteParameter> args)
        {
            if (args.Count == 0) throw new TsqlException(201, "Procedure or function 'sp_executesql' expects parameter '@statement', which was not supplied.");
            var stmt = Eval(args[0].ParameterValue, out var st);
            if (stmt == null) return;
            var ps = new List<Param>();
            var outs = new List<(string inner, string outer)>();
            if (args.Count > 1)
            {
                string decl = Conv.ToText(Eval(args[1].ParameterValue, out var dt), dt) ?? "";
                var declared = ParamDecl.Matches(decl).Select(m => new Param { Name = m.Groups[1].Value, Type = SqlType.Parse(m.Groups[2].Value), Output = m.Groups[3].Success }).ToList();
                for (int i = 2; i < args.Count; i++)
                {
                    var a = args[i];
                    var p = a.Variable != null ? declared.FirstOrDefault(d => d.Name.Equals(a.Variable.Name, StringComparison.OrdinalIgnoreCase)) : i - 2 < declared.Count ? declared[i - 2] : null;
                    if (p == null) throw new TsqlException(8145, (a.Variable?.Name ?? "Parameter") + " is not a parameter for procedure sp_executesql.");
                    p.Value = Conv.To(Eval(a.ParameterValue, out var vt), p.Type, vt);
                    if (a.IsOutput && a.ParameterValue is VariableReference vr) outs.Add((p.Name, vr.Name));
                }
                ps.AddRange(declared);
            }
            RunDynamic(Conv.ToText(stmt, st), ps, outs);
        }

        void RunDynamic(string text, List<Param> ps, List<(string inner, string outer)> outs)
        {
            var saved = vars;
            vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            if (ps != null) foreach (var p in ps) vars[p.Name] = new Var(p.Type, p.Value);
            try { RunText(text); }
            finally
            {
                var inner = vars;
                vars = saved;
                if (outs != null) foreach (var (i, o) in outs) if (vars.TryGetValue(o, out var v) && inner.TryGetValue(i, out var iv)) v.Value = Conv.To(iv.Value, v.Type, iv.Type);
            }
        }
    }
}
