// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// Translates T-SQL queries and expressions (as parsed by ScriptDom) into SQLite SQL, keeping
// the SQL Server type of every expression so that results carry the types the program expects
// and implicit conversions (dates in strings, numbers in strings) happen where SQL Server does them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    /// <summary>
    /// Translates parsed T-SQL queries, table sources, expressions and predicates into SQLite SQL
    /// text, carrying each fragment with its SQL Server type in X. Query, From, Expr and Bool call
    /// one another recursively to build that text. Each query level gets a Scope, and From fills
    /// its sources before the select list, WHERE and ORDER BY resolve column names against that
    /// scope and then against the outer ones.
    /// </summary>
    struct X
    {
        public string S; public SqlType T;
        public X(string s, SqlType t) { S = s; T = t; }
    }

    sealed class OutCol
    {
        public string Name; public SqlType Type;
        public OutCol(string n, SqlType t) { Name = n; Type = t; }
    }

    sealed class QueryOut { public string Sql; public List<OutCol> Cols; }

    sealed class Src { public string Alias; public TableInfo T; }

    sealed class Scope
    {
        public Scope Parent; public List<Src> Srcs = new List<Src>();
        public Scope(Scope parent) { Parent = parent; }
    }

    sealed class Translator
    {
        readonly Session s;
        public Translator(Session session) { s = session; }

        static string Q(string id) => Catalog.Q(id);
        static string Lit(string v) => "'" + v.Replace("'", "''") + "'";
        static TsqlException NotSupported(TSqlFragment f) => new TsqlException(40517, "Keyword or statement option '" + Describe(f) + "' is not supported in this version of SQL Server.", 16);
        static string Describe(TSqlFragment f)
        {
            var text = f.ScriptTokenStream == null ? f.GetType().Name : string.Concat(f.ScriptTokenStream.Skip(f.FirstTokenIndex).Take(Math.Min(8, f.LastTokenIndex - f.FirstTokenIndex + 1)).Select(t => t.Text));
            return text.Trim();
        }

        // ---------- queries ----------

        public QueryOut Query(QueryExpression q, Scope outer)
        {
            switch (q)
            {
                case QuerySpecification qs: return Spec(qs, outer);
                case QueryParenthesisExpression qp:
                    {
                        var inner = Query(qp.QueryExpression, outer);
                        return Finish(new QueryOut { Sql = "SELECT * FROM (" + inner.Sql + ")", Cols = inner.Cols }, q, outer);
                    }
                case BinaryQueryExpression bq:
                    {
                        var a = Query(bq.FirstQueryExpression, outer);
                        var b = Query(bq.SecondQueryExpression, outer);
                        if (a.Cols.Count != b.Cols.Count)
                            throw new TsqlException(205, "All queries combined using a UNION, INTERSECT or EXCEPT operator must have an equal number of expressions in their target lists.");
                        string op = bq.BinaryQueryExpressionType switch
                        {
                            BinaryQueryExpressionType.Union => bq.All ? " UNION ALL " : " UNION ",
                            BinaryQueryExpressionType.Except => " EXCEPT ",
                            _ => " INTERSECT "
                        };
                        var cols = a.Cols.Select((c, i) => new OutCol(c.Name, Wider(c.Type, b.Cols[i].Type))).ToList();
                        return Finish(new QueryOut { Sql = Part(a.Sql) + op + Part(b.Sql), Cols = cols }, q, outer);
                    }
                default: throw NotSupported(q);
            }
        }

        // A member of a compound query cannot carry its own ORDER BY or LIMIT in SQLite.
        static string Part(string sql) => sql.Contains(" ORDER BY ") || sql.Contains(" LIMIT ") ? "SELECT * FROM (" + sql + ")" : sql;

        // ORDER BY and OFFSET/FETCH of a compound or parenthesized query.
        QueryOut Finish(QueryOut r, QueryExpression q, Scope outer)
        {
            if (q.OrderByClause != null)
            {
                var sc = new Scope(outer);
                sc.Srcs.Add(new Src { Alias = "", T = new TableInfo { Name = "", Cols = r.Cols.Select(c => new ColInfo(c.Name, c.Type)).ToList() } });
                r.Sql = "SELECT * FROM (" + r.Sql + ")" + OrderBy(q.OrderByClause, sc, r.Cols, true);
            }
            if (q.OffsetClause != null)
                r.Sql += " LIMIT " + Expr(q.OffsetClause.FetchExpression, outer).S + " OFFSET " + Expr(q.OffsetClause.OffsetExpression, outer).S;
            return r;
        }

        QueryOut Spec(QuerySpecification qs, Scope outer)
        {
            var sc = new Scope(outer);
            var sb = new StringBuilder();
            string from = "";
            if (qs.FromClause != null)
                from = " FROM " + string.Join(", ", qs.FromClause.TableReferences.Select(t => From(t, sc)));
            var cols = new List<OutCol>();
            var items = new List<string>();
            foreach (var el in qs.SelectElements)
            {
                switch (el)
                {
                    case SelectStarExpression star:
                        {
                            var q = star.Qualifier?.Identifiers.Select(i => i.Value).ToList();
                            var srcs = q == null ? sc.Srcs : sc.Srcs.Where(x => x.Alias.Equals(q.Last(), StringComparison.OrdinalIgnoreCase)).ToList();
                            if (srcs.Count == 0)
                                throw q == null ? new TsqlException(263, "Must specify table to select from.") :
                                    new TsqlException(4104, "The multi-part identifier \"" + string.Join(".", q) + "\" could not be bound.");
                            foreach (var src in srcs)
                                foreach (var c in src.T.Cols)
                                {
                                    items.Add((c.Sql ?? Q(src.Alias) + "." + Q(c.Name)) + " AS " + Q(c.Name));
                                    cols.Add(new OutCol(c.Name, c.Type));
                                }
                            break;
                        }
                    case SelectScalarExpression se:
                        {
                            var x = Expr(se.Expression, sc);
                            var ne = se.Expression;
                            while (ne is ParenthesisExpression pe) ne = pe.Expression;
                            string name = se.ColumnName?.Value ?? (ne is ColumnReferenceExpression cr && cr.MultiPartIdentifier != null ? cr.MultiPartIdentifier.Identifiers.Last().Value : "");
                            items.Add(x.S + (name != "" ? " AS " + Q(name) : ""));
                            cols.Add(new OutCol(name, x.T));
                            break;
                        }
                    case SelectSetVariable sv:
                        {
                            var x = Expr(sv.Expression, sc);
                            items.Add(x.S);
                            cols.Add(new OutCol(sv.Variable.Name, x.T));
                            break;
                        }
                    default: throw NotSupported(el);
                }
            }
            sb.Append("SELECT ");
            if (qs.UniqueRowFilter == UniqueRowFilter.Distinct) sb.Append("DISTINCT ");
            sb.Append(string.Join(", ", items));
            sb.Append(from);
            if (qs.WhereClause != null) sb.Append(" WHERE ").Append(Bool(qs.WhereClause.SearchCondition, sc));
            // Only plain expressions are accepted in GROUP BY here, so ROLLUP, CUBE and GROUPING
            // SETS throw, while SQL Server supports all three.
            if (qs.GroupByClause != null)
                sb.Append(" GROUP BY ").Append(string.Join(", ", qs.GroupByClause.GroupingSpecifications.Select(g =>
                    g is ExpressionGroupingSpecification eg ? Expr(eg.Expression, sc).S : throw NotSupported(g))));
            if (qs.HavingClause != null) sb.Append(" HAVING ").Append(Bool(qs.HavingClause.SearchCondition, sc));
            if (qs.OrderByClause != null) sb.Append(OrderBy(qs.OrderByClause, sc, cols, false));
            if (qs.TopRowFilter != null) sb.Append(Top(qs.TopRowFilter, sc));
            else if (qs.OffsetClause != null)
                sb.Append(" LIMIT " + Expr(qs.OffsetClause.FetchExpression, sc).S + " OFFSET " + Expr(qs.OffsetClause.OffsetExpression, sc).S);
            return new QueryOut { Sql = sb.ToString(), Cols = cols };
        }

        public string Top(TopRowFilter top, Scope sc)
        {
            // TOP … PERCENT is refused here, and WITH TIES is never read, so rows that tie with
            // the last one are cut off. SQL Server accepts PERCENT, and with WITH TIES it returns
            // those tied rows.
            if (top.Percent) throw NotSupported(top);
            return " LIMIT " + Expr(top.Expression, sc).S;
        }

        string OrderBy(OrderByClause ob, Scope sc, List<OutCol> cols, bool outputOnly)
        {
            var parts = new List<string>();
            foreach (var el in ob.OrderByElements)
            {
                string e;
                SqlType t;
                if (el.Expression is IntegerLiteral il)
                {
                    e = il.Value;
                    int i = int.Parse(il.Value) - 1;
                    t = i >= 0 && i < cols.Count ? cols[i].Type : SqlType.Int;
                }
                else if (el.Expression is ColumnReferenceExpression cr && cr.MultiPartIdentifier?.Count == 1 &&
                         cols.FirstOrDefault(c => c.Name.Equals(cr.MultiPartIdentifier.Identifiers[0].Value, StringComparison.OrdinalIgnoreCase)) is OutCol oc)
                {
                    e = Q(oc.Name);
                    t = oc.Type;
                }
                else { var x = Expr(el.Expression, sc); e = x.S; t = x.T; }
                parts.Add(e + (t.IsStr ? " COLLATE TSQL" : "") + (el.SortOrder == SortOrder.Descending ? " DESC" : ""));
            }
            return " ORDER BY " + string.Join(", ", parts);
        }

        // ---------- FROM ----------

        public string From(TableReference t, Scope sc)
        {
            switch (t)
            {
                case NamedTableReference nt:
                    {
                        var ti = s.Table(nt.SchemaObject, true);
                        string alias = nt.Alias?.Value ?? nt.SchemaObject.BaseIdentifier.Value;
                        sc.Srcs.Add(new Src { Alias = alias, T = ti });
                        return ti.SqlName + " AS " + Q(alias);
                    }
                case QualifiedJoin qj:
                    {
                        string a = From(qj.FirstTableReference, sc), b = From(qj.SecondTableReference, sc);
                        string kind = qj.QualifiedJoinType switch
                        {
                            QualifiedJoinType.LeftOuter => " LEFT JOIN ",
                            QualifiedJoinType.RightOuter => " RIGHT JOIN ",
                            QualifiedJoinType.FullOuter => " FULL JOIN ",
                            _ => " JOIN "
                        };
                        return a + kind + b + " ON " + Bool(qj.SearchCondition, sc);
                    }
                case UnqualifiedJoin uj when uj.UnqualifiedJoinType == UnqualifiedJoinType.CrossJoin:
                    return From(uj.FirstTableReference, sc) + " CROSS JOIN " + From(uj.SecondTableReference, sc);
                // APPLY is handled only when its right side is a query with TOP 1 and no GROUP BY.
                // Any other CROSS or OUTER APPLY falls through to the default case and throws,
                // though SQL Server accepts APPLY of any query.
                case UnqualifiedJoin ap when ap.UnqualifiedJoinType != UnqualifiedJoinType.CrossJoin && ap.SecondTableReference is QueryDerivedTable dt && SingleRow(dt.QueryExpression):
                    {
                        // APPLY of a query that gives at most one row: each of its columns is a
                        // correlated subquery; CROSS APPLY also drops the rows it finds nothing for.
                        string left = From(ap.FirstTableReference, sc);
                        var q = Query(dt.QueryExpression, sc);
                        var names = dt.Columns.Count > 0 ? dt.Columns.Select(c => c.Value).ToList() : q.Cols.Select(c => c.Name).ToList();
                        string inner = Renamed(q.Sql, names), alias = dt.Alias.Value;
                        sc.Srcs.Add(new Src { Alias = alias, T = new TableInfo { Name = alias, Cols = names.Select((n, i) => new ColInfo(n, q.Cols[i].Type) { Sql = "(SELECT " + Q(n) + " FROM (" + inner + ") LIMIT 1)" }).ToList() } });
                        return ap.UnqualifiedJoinType == UnqualifiedJoinType.CrossApply ? left + " JOIN (SELECT 1) AS " + Q("__" + alias) + " ON EXISTS (" + q.Sql + ")" : left;
                    }
                // dm_db_index_physical_stats is the only table-valued function this stub knows. A
                // reference to any other table-valued function throws, where SQL Server would call
                // it.
                case SchemaObjectFunctionTableReference fr when fr.SchemaObject.BaseIdentifier.Value.Equals("dm_db_index_physical_stats", StringComparison.OrdinalIgnoreCase):
                    {
                        if (fr.Parameters.Count < 5) throw new TsqlException(216, "Parameters were not supplied for the function 'sys.dm_db_index_physical_stats'.");
                        if (fr.Parameters.Count > 5) throw new TsqlException(8144, "Procedure or function dm_db_index_physical_stats has too many arguments specified.");
                        s.CountPages(s.Eval(fr.Parameters[0], out _));
                        var ti = Catalog.View("sys", "dm_db_index_physical_stats");
                        // Only the database, object and index arguments are used. The partition
                        // number and the mode are counted but never read, while SQL Server filters
                        // by partition and takes the scan mode from the mode argument.
                        string alias = fr.Alias?.Value ?? "dm_db_index_physical_stats", obj = Expr(fr.Parameters[1], sc).S, idx = Expr(fr.Parameters[2], sc).S;
                        sc.Srcs.Add(new Src { Alias = alias, T = ti });
                        return "(SELECT * FROM " + ti.SqlName + " WHERE (" + obj + " IS NULL OR object_id = " + obj + ") AND (" + idx + " IS NULL OR " + idx + " = -1 OR index_id = " + idx + ")) AS " + Q(alias);
                    }
                case JoinParenthesisTableReference jp:
                    return "(" + From(jp.Join, sc) + ")";
                case QueryDerivedTable dt:
                    {
                        var q = Query(dt.QueryExpression, sc.Parent);
                        var cols = q.Cols;
                        string sql = q.Sql;
                        if (dt.Columns.Count > 0)
                        {
                            if (dt.Columns.Count != cols.Count) throw new TsqlException(8158, "'" + dt.Alias.Value + "' has more columns than were specified in the column list.");
                            cols = cols.Select((c, i) => new OutCol(dt.Columns[i].Value, c.Type)).ToList();
                            sql = Renamed(q.Sql, dt.Columns.Select(c => c.Value).ToList());
                        }
                        string alias = dt.Alias.Value;
                        sc.Srcs.Add(new Src { Alias = alias, T = new TableInfo { Name = alias, Cols = cols.Select(c => new ColInfo(c.Name, c.Type)).ToList() } });
                        return "(" + sql + ") AS " + Q(alias);
                    }
                case InlineDerivedTable it:
                    {
                        var rows = it.RowValues.Select(r => r.ColumnValues.Select(v => Expr(v, sc)).ToList()).ToList();
                        var names = it.Columns.Select(c => c.Value).ToList();
                        var sql = "SELECT " + string.Join(", ", names.Select((n, i) => "column" + (i + 1) + " AS " + Q(n))) +
                                  " FROM (VALUES " + string.Join(", ", rows.Select(r => "(" + string.Join(", ", r.Select(v => v.S)) + ")")) + ")";
                        string alias = it.Alias.Value;
                        sc.Srcs.Add(new Src { Alias = alias, T = new TableInfo { Name = alias, Cols = names.Select((n, i) => new ColInfo(n, rows[0][i].T)).ToList() } });
                        return "(" + sql + ") AS " + Q(alias);
                    }
                default: throw NotSupported(t);
            }
        }

        static bool SingleRow(QueryExpression q) =>
            q is QuerySpecification qs && qs.GroupByClause == null &&
            (qs.TopRowFilter?.Expression is IntegerLiteral { Value: "1" } || qs.TopRowFilter?.Expression is ParenthesisExpression { Expression: IntegerLiteral { Value: "1" } });

        // A query whose output columns take new names: the first row of a VALUES list names them.
        public static string Renamed(string sql, List<string> names) =>
            "SELECT * FROM (SELECT " + string.Join(", ", names.Select(n => "NULL AS " + Q(n))) + " WHERE 0 UNION ALL SELECT * FROM (" + sql + "))";

        // ---------- expressions ----------

        public X Expr(ScalarExpression e, Scope sc)
        {
            switch (e)
            {
                case null: return new X("NULL", SqlType.Null);
                case IntegerLiteral il:
                    {
                        long v = long.Parse(il.Value, CultureInfo.InvariantCulture);
                        return new X(il.Value, v >= int.MinValue && v <= int.MaxValue ? SqlType.Int : new SqlType("decimal", 0, il.Value.Length, 0));
                    }
                case NumericLiteral nl:
                    {
                        string v = nl.Value;
                        int dot = v.IndexOf('.');
                        int scale = dot < 0 ? 0 : v.Length - dot - 1, prec = Math.Max(v.Replace(".", "").TrimStart('0').Length, scale);
                        return new X(v.StartsWith(".") ? "0" + v : v.EndsWith(".") ? v + "0" : v, new SqlType("decimal", 0, Math.Max(prec, 1), scale));
                    }
                case RealLiteral rl: return new X(rl.Value, SqlType.Float);
                case MoneyLiteral ml: return new X(ml.Value.TrimStart('$'), new SqlType("money", 0, 19, 4));
                case StringLiteral sl: return new X(Lit(sl.Value), new SqlType(sl.IsNational ? "nvarchar" : "varchar", Math.Max(sl.Value.Length, 1)));
                case NullLiteral: return new X("NULL", SqlType.Null);
                case BinaryLiteral bl: return new X("X'" + (bl.Value.StartsWith("0x", StringComparison.OrdinalIgnoreCase) ? bl.Value.Substring(2) : bl.Value) + "'", new SqlType("varbinary", Math.Max(1, bl.Value.Length / 2)));
                case DefaultLiteral: throw new TsqlException(156, "Incorrect syntax near the keyword 'DEFAULT'.");
                case VariableReference vr: return s.VarRef(vr.Name);
                case GlobalVariableExpression gv: return s.GlobalVar(gv.Name);
                case ParenthesisExpression pe: { var x = Expr(pe.Expression, sc); return new X("(" + x.S + ")", x.T); }
                case UnaryExpression ue:
                    {
                        var x = Expr(ue.Expression, sc);
                        if (x.T.IsStr) x = Cast(x, SqlType.Int);
                        return ue.UnaryExpressionType switch
                        {
                            UnaryExpressionType.Negative => new X("(-" + x.S + ")", x.T),
                            UnaryExpressionType.BitwiseNot => new X("(~" + x.S + ")", x.T),
                            _ => x
                        };
                    }
                case BinaryExpression be: return Binary(be, sc);
                case ColumnReferenceExpression cr: return Column(cr, sc);
                case ScalarSubquery sq:
                    {
                        var q = Query(sq.QueryExpression, sc);
                        if (q.Cols.Count != 1) throw new TsqlException(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.");
                        return new X("(" + q.Sql + ")", q.Cols[0].Type);
                    }
                case CastCall cc: return Convert(cc.Parameter, cc.DataType, null, false, sc);
                case ConvertCall cv: return Convert(cv.Parameter, cv.DataType, cv.Style, false, sc);
                case TryCastCall tc: return Convert(tc.Parameter, tc.DataType, null, true, sc);
                case TryConvertCall tv: return Convert(tv.Parameter, tv.DataType, tv.Style, true, sc);
                case SearchedCaseExpression sce:
                    {
                        var whens = sce.WhenClauses.Select(w => (Bool(w.WhenExpression, sc), Expr(w.ThenExpression, sc))).ToList();
                        var els = sce.ElseExpression == null ? (X?)null : Expr(sce.ElseExpression, sc);
                        return CaseOf(whens, els, null);
                    }
                case SimpleCaseExpression sce:
                    {
                        var input = Expr(sce.InputExpression, sc);
                        var whens = sce.WhenClauses.Select(w => { var (a, b) = Coerce(input, Expr(w.WhenExpression, sc)); string co = Collate(a, b); return (a.S + " = " + (co == "" ? b.S : "(" + b.S + ")" + co), Expr(w.ThenExpression, sc)); }).ToList();
                        var els = sce.ElseExpression == null ? (X?)null : Expr(sce.ElseExpression, sc);
                        return CaseOf(whens, els, null);
                    }
                case IIfCall iif:
                    return CaseOf(new List<(string, X)> { (Bool(iif.Predicate, sc), Expr(iif.ThenExpression, sc)) }, Expr(iif.ElseExpression, sc), null);
                case CoalesceExpression ce:
                    {
                        var xs = ce.Expressions.Select(x => Expr(x, sc)).ToList();
                        var t = xs.Select(x => x.T).Aggregate(Wider);
                        return new X("coalesce(" + string.Join(", ", xs.Select(x => Fit(x, t).S)) + ")", t);
                    }
                case NullIfExpression ni:
                    {
                        var (a, b) = Coerce(Expr(ni.FirstExpression, sc), Expr(ni.SecondExpression, sc));
                        return new X("nullif(" + a.S + ", " + (Collate(a, b) == "" ? b.S : "(" + b.S + ") COLLATE TSQL") + ")", a.T);
                    }
                case LeftFunctionCall lf:
                    {
                        var a = Str(Expr(lf.Parameters[0], sc)); var n = Expr(lf.Parameters[1], sc);
                        return new X("tsql_left(" + a.S + ", " + n.S + ")", a.T);
                    }
                case RightFunctionCall rf:
                    {
                        var a = Str(Expr(rf.Parameters[0], sc)); var n = Expr(rf.Parameters[1], sc);
                        return new X("tsql_right(" + a.S + ", " + n.S + ")", a.T);
                    }
                case ParameterlessCall pc:
                    // CURRENT_USER, SESSION_USER, SYSTEM_USER and USER all give the login here. In
                    // SQL Server, CURRENT_USER, USER and SESSION_USER give the database user name,
                    // which can differ from the login.
                    return pc.ParameterlessCallType == ParameterlessCallType.CurrentTimestamp ? new X("tsql_now()", SqlType.DateTime) : new X(Lit(s.Login), SqlType.SysName);
                case FunctionCall fc: return Function(fc, sc);
                default: throw NotSupported(e);
            }
        }

        X CaseOf(List<(string when, X then)> whens, X? els, string input)
        {
            var t = whens.Select(w => w.then.T).Concat(els == null ? new SqlType[0] : new[] { els.Value.T }).Aggregate(Wider);
            var sb = new StringBuilder("CASE");
            foreach (var (w, th) in whens) sb.Append(" WHEN ").Append(w).Append(" THEN ").Append(Fit(th, t).S);
            if (els != null) sb.Append(" ELSE ").Append(Fit(els.Value, t).S);
            sb.Append(" END");
            return new X(sb.ToString(), t);
        }

        // The type SQL Server gives an expression that joins two types (CASE, COALESCE, UNION).
        public static SqlType Wider(SqlType a, SqlType b)
        {
            if (a.IsNull) return b;
            if (b.IsNull) return a;
            if (a.IsStr && b.IsStr)
            {
                string name = a.IsUnicode || b.IsUnicode ? "nvarchar" : "varchar";
                int len = a.Len < 0 || b.Len < 0 ? -1 : Math.Max(a.Len, b.Len);
                return new SqlType(name, len);
            }
            if ((a.Name is "decimal" or "numeric" || b.Name is "decimal" or "numeric") && a.IsNum && b.IsNum && !(a.Name is "float" or "real") && !(b.Name is "float" or "real"))
            {
                int s1 = a.IsInt ? 0 : a.Scale, s2 = b.IsInt ? 0 : b.Scale;
                int i1 = (a.IsInt ? IntDigits(a) : a.Prec - s1), i2 = (b.IsInt ? IntDigits(b) : b.Prec - s2);
                int sc = Math.Max(s1, s2);
                return new SqlType("decimal", 0, Math.Min(38, Math.Max(i1, i2) + sc), sc);
            }
            return a.Precedence >= b.Precedence ? a : b;
        }

        static int IntDigits(SqlType t) => t.Name switch { "tinyint" => 3, "smallint" => 5, "int" => 10, "bigint" => 19, _ => 1 };

        // Converts x to type t where SQL Server would convert implicitly (a string meeting a date or a number).
        X Fit(X x, SqlType t)
        {
            if (x.T.IsNull || t.IsNull) return x;
            if (x.T.IsStr && (t.IsDate || t.IsNum)) return Cast(x, t);
            if ((x.T.IsNum || x.T.IsDate) && t.IsStr) return Cast(x, t.Len > 0 && t.Len < 30 ? new SqlType(t.Name, 30) : t);
            return x;
        }

        public X Cast(X x, SqlType t, string style = "NULL", bool tryCast = false) =>
            new X("tsql_conv(" + x.S + ", " + Lit(t.ToString()) + ", " + style + ", " + Lit(x.T.ToString()) + ", " + (tryCast ? 1 : 0) + ")", t);

        X Convert(ScalarExpression p, DataTypeReference dt, ScalarExpression style, bool tryCast, Scope sc)
        {
            var t = s.TypeOf(dt, true);
            var x = Expr(p, sc);
            string st = style == null ? "NULL" : Expr(style, sc).S;
            return Cast(x, t, st, tryCast);
        }

        X Str(X x) => x.T.IsStr || x.T.IsNull ? x : Cast(x, x.T.IsBin ? new SqlType("varchar", -1) : new SqlType("varchar", 30));

        // Pairs of operands are brought to one type as SQL Server does before comparing them.
        public (X, X) Coerce(X a, X b)
        {
            if (a.T.IsNull || b.T.IsNull) return (a, b);
            if (a.T.IsStr && !b.T.IsStr && (b.T.IsNum || b.T.IsDate || b.T.Name == "uniqueidentifier")) return (Cast(a, b.T.Name == "bit" ? SqlType.Int : b.T), b);
            if (b.T.IsStr && !a.T.IsStr && (a.T.IsNum || a.T.IsDate || a.T.Name == "uniqueidentifier")) return (a, Cast(b, a.T.Name == "bit" ? SqlType.Int : a.T));
            return (a, b);
        }

        static string Collate(X a, X b) => (a.T.IsStr || a.T.IsNull) && (b.T.IsStr || b.T.IsNull) && !(a.T.IsNull && b.T.IsNull) ? " COLLATE TSQL" : "";

        X Binary(BinaryExpression be, Scope sc)
        {
            var a = Expr(be.FirstExpression, sc);
            var b = Expr(be.SecondExpression, sc);
            switch (be.BinaryExpressionType)
            {
                case BinaryExpressionType.Add:
                    if ((a.T.IsStr || a.T.IsNull) && (b.T.IsStr || b.T.IsNull) && !(a.T.IsNull && b.T.IsNull))
                    {
                        var t = Wider(a.T, b.T);
                        int len = a.T.Len < 0 || b.T.Len < 0 ? -1 : a.T.Len + b.T.Len;
                        if (len > (t.IsUnicode ? 4000 : 8000)) len = -1;
                        return new X("(" + a.S + " || " + b.S + ")", new SqlType(t.Name is "text" ? "varchar" : t.Name is "ntext" ? "nvarchar" : t.Name, len));
                    }
                    if (a.T.IsDate && !b.T.IsDate) return new X("tsql_dateadd('day', " + Num(b).S + ", " + a.S + ")", a.T);
                    if (b.T.IsDate && !a.T.IsDate) return new X("tsql_dateadd('day', " + Num(a).S + ", " + b.S + ")", b.T);
                    return Arith(a, b, "+", '+');
                case BinaryExpressionType.Subtract:
                    if (a.T.IsDate && !b.T.IsDate) return new X("tsql_dateadd('day', -(" + Num(b).S + "), " + a.S + ")", a.T);
                    if (a.T.IsDate && b.T.IsDate) return new X("tsql_dateadd('ms', tsql_datediff('ms', " + b.S + ", " + a.S + "), '1900-01-01 00:00:00.000')", SqlType.DateTime);
                    return Arith(a, b, "-", '-');
                case BinaryExpressionType.Multiply: return Arith(a, b, "*", '*');
                case BinaryExpressionType.Divide: return Arith(a, b, "/", '/');
                case BinaryExpressionType.Modulo: return Arith(a, b, "%", '%');
                case BinaryExpressionType.BitwiseAnd: return new X("(" + Num(a).S + " & " + Num(b).S + ")", SqlType.Arith(a.T, b.T, '&'));
                case BinaryExpressionType.BitwiseOr: return new X("(" + Num(a).S + " | " + Num(b).S + ")", SqlType.Arith(a.T, b.T, '|'));
                case BinaryExpressionType.BitwiseXor: return new X("((" + a.S + " | " + b.S + ") - (" + a.S + " & " + b.S + "))", SqlType.Arith(a.T, b.T, '^'));
                default: throw NotSupported(be);
            }
        }

        X Num(X x) => x.T.IsStr ? Cast(x, SqlType.Int) : x;

        X Arith(X a, X b, string op, char kind)
        {
            if (a.T.IsStr && !b.T.IsStr) a = Cast(a, b.T.IsNull ? SqlType.Int : b.T);
            else if (b.T.IsStr && !a.T.IsStr) b = Cast(b, a.T.IsNull ? SqlType.Int : a.T);
            else if (a.T.IsStr && b.T.IsStr) throw new TsqlException(402, "The data types " + a.T.Name + " and " + b.T.Name + " are incompatible in the " + (kind == '-' ? "subtract" : kind == '*' ? "multiply" : kind == '/' ? "divide" : "modulo") + " operator.");
            var t = SqlType.Arith(a.T, b.T, kind);
            if (kind == '/' || kind == '%')
            {
                string left = t.IsInt ? a.S : "CAST(" + a.S + " AS REAL)";
                return new X("(" + left + " " + op + " tsql_nz(" + b.S + "))", t);
            }
            return new X("(" + a.S + " " + op + " " + b.S + ")", t);
        }

        X Column(ColumnReferenceExpression cr, Scope sc)
        {
            if (cr.ColumnType == ColumnType.Wildcard) return new X("*", SqlType.Int);
            if (cr.MultiPartIdentifier == null) throw NotSupported(cr);
            var ids = cr.MultiPartIdentifier.Identifiers.Select(i => i.Value).ToList();
            string name = ids.Last();
            if (ids.Count == 1)
            {
                for (var x = sc; x != null; x = x.Parent)
                    foreach (var src in x.Srcs)
                    {
                        var c = src.T.Find(name);
                        if (c != null) return new X(c.Sql ?? (src.Alias == "" ? "" : Q(src.Alias) + ".") + Q(c.Name), c.Type);
                    }
                throw new TsqlException(207, "Invalid column name '" + name + "'.");
            }
            string qual = ids[ids.Count - 2];
            for (var x = sc; x != null; x = x.Parent)
                foreach (var src in x.Srcs)
                    if (src.Alias.Equals(qual, StringComparison.OrdinalIgnoreCase))
                    {
                        var c = src.T.Find(name);
                        if (c == null) throw new TsqlException(207, "Invalid column name '" + name + "'.");
                        return new X(c.Sql ?? Q(src.Alias) + "." + Q(c.Name), c.Type);
                    }
            throw new TsqlException(4104, "The multi-part identifier \"" + string.Join(".", ids) + "\" could not be bound.");
        }

        // ---------- functions ----------

        static readonly HashSet<string> DateParts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        { "year", "yy", "yyyy", "quarter", "qq", "q", "month", "mm", "m", "dayofyear", "dy", "y", "day", "dd", "d", "week", "wk", "ww", "weekday", "dw", "w",
          "hour", "hh", "minute", "mi", "n", "second", "ss", "s", "millisecond", "ms" };

        string Part(ScalarExpression e)
        {
            string p = e is ColumnReferenceExpression cr ? cr.MultiPartIdentifier.Identifiers.Last().Value : e is Literal sl ? sl.Value : null;
            if (p == null || !DateParts.Contains(p)) throw new TsqlException(155, "'" + p + "' is not a recognized datepart option.");
            return Lit(p.ToLowerInvariant());
        }

        X Function(FunctionCall fc, Scope sc)
        {
            string name = fc.FunctionName.Value.ToUpperInvariant();
            // Any call with a target, such as a schema-qualified dbo.fn(...), throws 4121 here.
            // SQL Server resolves such a call to the user-defined function.
            if (fc.CallTarget != null) throw new TsqlException(4121, "Cannot find either column \"" + Describe(fc.CallTarget).TrimEnd('.') + "\" or the user-defined function or aggregate \"" + Describe(fc).Split('(')[0] + "\", or the name is ambiguous.");
            var ps = fc.Parameters;
            X P(int i) => Expr(ps[i], sc);
            void Args(int min, int max)
            {
                if (ps.Count < min || ps.Count > max)
                    throw new TsqlException(174, "The " + name.ToLowerInvariant() + " function requires " + min + " argument(s).");
            }
            string distinct = fc.UniqueRowFilter == UniqueRowFilter.Distinct ? "DISTINCT " : "";
            string over = fc.OverClause == null ? "" : Over(fc.OverClause, sc);
            switch (name)
            {
                case "ISNULL":
                    {
                        Args(2, 2);
                        var a = P(0); var b = P(1);
                        var t = a.T.IsNull ? b.T : a.T;
                        return new X("ifnull(" + a.S + ", " + Fit(b, t).S + ")", t);
                    }
                case "GETDATE": case "SYSDATETIME": case "CURRENT_TIMESTAMP": Args(0, 0); return new X("tsql_now()", name == "SYSDATETIME" ? new SqlType("datetime2", 0, 0, 7) : SqlType.DateTime);
                // SYSUTCDATETIME is typed datetime here, while SQL Server returns datetime2(7), as
                // the SYSDATETIME case above does.
                case "GETUTCDATE": case "SYSUTCDATETIME": Args(0, 0); return new X("tsql_utcnow()", SqlType.DateTime);
                case "COUNT": case "COUNT_BIG":
                    return new X("count(" + distinct + (ps.Count == 0 ? "*" : P(0).S) + ")" + over, name == "COUNT" ? SqlType.Int : SqlType.BigInt);
                case "SUM":
                    {
                        var a = P(0);
                        var t = a.T.IsInt ? (a.T.Name == "bigint" ? SqlType.BigInt : SqlType.Int) : a.T.Name is "decimal" or "numeric" ? new SqlType("decimal", 0, 38, a.T.Scale) :
                                a.T.Name is "money" or "smallmoney" ? new SqlType("money", 0, 19, 4) : a.T.IsStr ? throw new TsqlException(8117, "Operand data type " + a.T.Name + " is invalid for sum operator.") : a.T;
                        return new X("sum(" + distinct + a.S + ")" + over, t);
                    }
                case "AVG":
                    {
                        var a = P(0);
                        if (a.T.IsInt) return new X("CAST(avg(" + distinct + a.S + ")" + over + " AS INTEGER)", a.T.Name == "bigint" ? SqlType.BigInt : SqlType.Int);
                        var t = a.T.Name is "decimal" or "numeric" ? new SqlType("decimal", 0, 38, Math.Max(6, a.T.Scale)) : a.T;
                        return new X("avg(" + distinct + a.S + ")" + over, t);
                    }
                case "MIN": case "MAX": { var a = P(0); return new X(name.ToLowerInvariant() + "(" + distinct + a.S + ")" + over, a.T); }
                case "ROW_NUMBER": case "RANK": case "DENSE_RANK": return new X(name.ToLowerInvariant() + "()" + over, SqlType.BigInt);
                case "LEN": { Args(1, 1); var a = P(0); return new X("length(rtrim(" + Str(a).S + "))", SqlType.Int); }
                case "DATALENGTH": { var a = P(0); return new X("tsql_datalength(" + a.S + ", " + Lit(a.T.ToString()) + ")", SqlType.Int); }
                case "SUBSTRING": { Args(3, 3); var a = Str(P(0)); return new X("substr(" + a.S + ", " + P(1).S + ", " + P(2).S + ")", a.T); }
                case "LTRIM": case "RTRIM": case "TRIM":
                    { Args(1, 1); var a = Str(P(0)); return new X(name.ToLowerInvariant() + "(" + a.S + ", ' ')", a.T); }
                case "UPPER": case "LOWER": { Args(1, 1); var a = Str(P(0)); return new X("tsql_" + name.ToLowerInvariant() + "(" + a.S + ")", a.T); }
                case "REPLACE":
                    {
                        Args(3, 3); var a = Str(P(0));
                        return new X("tsql_replace(" + a.S + ", " + Str(P(1)).S + ", " + Str(P(2)).S + ")", new SqlType(a.T.IsUnicode ? "nvarchar" : "varchar", a.T.Len < 0 || a.T.Len > 4000 ? -1 : 8000));
                    }
                case "CHARINDEX": Args(2, 3); return new X("tsql_charindex(" + Str(P(0)).S + ", " + Str(P(1)).S + (ps.Count > 2 ? ", " + P(2).S : ", 1") + ")", SqlType.Int);
                case "PATINDEX": Args(2, 2); return new X("tsql_patindex(" + Str(P(0)).S + ", " + Str(P(1)).S + ")", SqlType.Int);
                case "REPLICATE": { Args(2, 2); var a = Str(P(0)); return new X("tsql_replicate(" + a.S + ", " + P(1).S + ")", new SqlType(a.T.IsUnicode ? "nvarchar" : "varchar", 8000)); }
                case "SPACE": Args(1, 1); return new X("tsql_replicate(' ', " + P(0).S + ")", new SqlType("varchar", 8000));
                case "REVERSE": { var a = Str(P(0)); return new X("tsql_reverse(" + a.S + ")", a.T); }
                case "STUFF": { Args(4, 4); var a = Str(P(0)); return new X("tsql_stuff(" + a.S + ", " + P(1).S + ", " + P(2).S + ", " + Str(P(3)).S + ")", new SqlType(a.T.IsUnicode ? "nvarchar" : "varchar", 8000)); }
                case "CHAR": Args(1, 1); return new X("tsql_char(" + P(0).S + ")", new SqlType("char", 1));
                case "NCHAR": Args(1, 1); return new X("char(" + P(0).S + ")", new SqlType("nchar", 1));
                case "ASCII": case "UNICODE": Args(1, 1); return new X("unicode(" + Str(P(0)).S + ")", SqlType.Int);
                case "STR":
                    Args(1, 3);
                    return new X("tsql_str(" + P(0).S + ", " + (ps.Count > 1 ? P(1).S : "10") + ", " + (ps.Count > 2 ? P(2).S : "0") + ")", new SqlType("varchar", 10));
                // The result is always typed varchar(8000) and the argument count is not checked.
                // SQL Server returns nvarchar when any argument is nvarchar, and it requires at
                // least two arguments.
                case "CONCAT":
                    return new X("(" + string.Join(" || ", ps.Select(p => "ifnull(" + Str(Expr(p, sc)).S + ", '')")) + ")", new SqlType("varchar", 8000));
                case "ISNUMERIC": Args(1, 1); return new X("tsql_isnumeric(" + P(0).S + ")", SqlType.Int);
                case "ISDATE": Args(1, 1); return new X("tsql_isdate(" + P(0).S + ")", SqlType.Int);
                case "ROUND":
                    {
                        Args(2, 3); var a = P(0);
                        return new X("tsql_round(" + Num(a).S + ", " + P(1).S + ", " + (ps.Count > 2 ? P(2).S : "0") + ")", a.T.IsStr ? SqlType.Float : a.T);
                    }
                case "ABS": { Args(1, 1); var a = P(0); return new X("abs(" + Num(a).S + ")", a.T); }
                case "CEILING": case "FLOOR": case "SIGN":
                    { Args(1, 1); var a = P(0); return new X("tsql_" + name.ToLowerInvariant() + "(" + Num(a).S + ")", a.T.Name is "decimal" or "numeric" ? new SqlType("decimal", 0, a.T.Prec, 0) : a.T); }
                case "POWER": { Args(2, 2); var a = P(0); return new X("tsql_power(" + Num(a).S + ", " + P(1).S + ")", a.T.IsInt ? a.T : SqlType.Float); }
                case "SQRT": Args(1, 1); return new X("tsql_power(" + P(0).S + ", 0.5)", SqlType.Float);
                case "YEAR": case "MONTH": case "DAY":
                    Args(1, 1); return new X("tsql_datepart(" + Lit(name.ToLowerInvariant()) + ", " + P(0).S + ")", SqlType.Int);
                case "DATEPART": Args(2, 2); return new X("tsql_datepart(" + Part(ps[0]) + ", " + P(1).S + ")", SqlType.Int);
                case "DATENAME": Args(2, 2); return new X("tsql_datename(" + Part(ps[0]) + ", " + P(1).S + ")", new SqlType("nvarchar", 30));
                case "DATEADD":
                    {
                        Args(3, 3); var d = P(2);
                        return new X("tsql_dateadd(" + Part(ps[0]) + ", " + P(1).S + ", " + d.S + ")", d.T.IsDate ? d.T : SqlType.DateTime);
                    }
                case "DATEDIFF": Args(3, 3); return new X("tsql_datediff(" + Part(ps[0]) + ", " + P(1).S + ", " + P(2).S + ")", SqlType.Int);
                case "EOMONTH": Args(1, 2); return new X("tsql_eomonth(" + P(0).S + ", " + (ps.Count > 1 ? P(1).S : "0") + ")", new SqlType("date"));
                case "DATEFROMPARTS": Args(3, 3); return new X("tsql_conv(printf('%04d-%02d-%02d', " + P(0).S + ", " + P(1).S + ", " + P(2).S + "), 'date', NULL, 'varchar', 0)", new SqlType("date"));
                case "NEWID": Args(0, 0); return new X("tsql_newid()", SqlType.Guid);
                // This gives @@IDENTITY. In SQL Server, SCOPE_IDENTITY ignores identity values
                // created in other scopes, such as triggers, while @@IDENTITY includes them.
                case "SCOPE_IDENTITY": Args(0, 0); return s.GlobalVar("@@IDENTITY");
                case "IDENT_CURRENT": Args(1, 1); return new X("tsql_identcurrent(" + Str(P(0)).S + ")", new SqlType("decimal", 0, 38, 0));
                // Any argument is ignored and the current database name is always returned. In SQL
                // Server, DB_NAME(id) gives the name of the database with that id.
                case "DB_NAME": return new X(Lit(s.DbName), SqlType.SysName);
                case "DB_ID": return new X(ps.Count == 0 ? "(SELECT id FROM temp.__dbs WHERE name = " + Lit(s.DbName) + ")" : "(SELECT id FROM temp.__dbs WHERE name = " + P(0).S + ")", SqlType.Int);
                // USER_NAME, SUSER_NAME and SUSER_SNAME ignore any argument and give the session's
                // login. SQL Server resolves the given id, and its USER_NAME gives the database
                // user name rather than the login.
                case "USER_NAME": case "SUSER_NAME": case "SUSER_SNAME": case "HOST_NAME": case "APP_NAME": case "ORIGINAL_LOGIN":
                    return new X(Lit(name == "HOST_NAME" ? s.Host : name == "APP_NAME" ? s.App : s.Login), SqlType.SysName);
                case "OBJECT_ID":
                    // The optional second argument, the object type, passes the count check but is
                    // never read. SQL Server returns an id only when the object has that type.
                    Args(1, 2);
                    if (ps[0] is StringLiteral ol) { long id = s.ObjectId(ol.Value); return new X(id == 0 ? "NULL" : id.ToString(CultureInfo.InvariantCulture), SqlType.Int); }
                    return new X("(SELECT id FROM __obj WHERE name = tsql_basename(" + P(0).S + ") AND type <> 'IX')", SqlType.Int);
                // The optional database id argument is ignored, so the lookup always uses the
                // current database's objects. In SQL Server, that argument selects the database.
                case "OBJECT_NAME": Args(1, 2); return new X("(SELECT name FROM __obj WHERE id = " + P(0).S + ")", SqlType.SysName);
                case "COL_LENGTH":
                    Args(2, 2);
                    return new X("(SELECT c.maxlen FROM __col c JOIN __obj o ON o.id = c.obj WHERE o.name = tsql_basename(" + P(0).S + ") AND o.type IN ('U','V') AND c.name = " + P(1).S + ")", new SqlType("smallint"));
                case "ERROR_MESSAGE": return s.GlobalVar("ERROR_MESSAGE");
                case "ERROR_NUMBER": return s.GlobalVar("ERROR_NUMBER");
                // These three always give NULL here. SQL Server returns the severity, state and
                // line of the caught error when they are called inside a CATCH block.
                case "ERROR_SEVERITY": case "ERROR_STATE": case "ERROR_LINE": return new X("NULL", SqlType.Int);
                case "CHOOSE":
                    {
                        var idx = P(0); var opts = ps.Skip(1).Select(p => Expr(p, sc)).ToList();
                        var t = opts.Select(o => o.T).Aggregate(Wider);
                        return new X("CASE " + idx.S + string.Concat(opts.Select((o, i) => " WHEN " + (i + 1) + " THEN " + Fit(o, t).S)) + " END", t);
                    }
                default:
                    // Names not listed above throw 195 even where SQL Server has such a built-in,
                    // for example FORMAT, LOG or RAND.
                    throw new TsqlException(195, "'" + fc.FunctionName.Value + "' is not a recognized built-in function name.");
            }
        }

        string Over(OverClause oc, Scope sc)
        {
            // A ROWS or RANGE window frame throws here, while SQL Server accepts frames in OVER
            // clauses.
            if (oc.WindowFrameClause != null) throw NotSupported(oc);
            var parts = new List<string>();
            if (oc.Partitions.Count > 0) parts.Add("PARTITION BY " + string.Join(", ", oc.Partitions.Select(p => Expr(p, sc).S)));
            if (oc.OrderByClause != null) parts.Add(OrderBy(oc.OrderByClause, sc, new List<OutCol>(), false).Trim());
            return " OVER (" + string.Join(" ", parts) + ")";
        }

        // ---------- predicates ----------

        public string Bool(BooleanExpression b, Scope sc)
        {
            switch (b)
            {
                case BooleanComparisonExpression c:
                    {
                        var (x, y) = Coerce(Expr(c.FirstExpression, sc), Expr(c.SecondExpression, sc));
                        string op = c.ComparisonType switch
                        {
                            BooleanComparisonType.Equals => " = ",
                            BooleanComparisonType.NotEqualToBrackets or BooleanComparisonType.NotEqualToExclamation => " <> ",
                            BooleanComparisonType.GreaterThan => " > ",
                            BooleanComparisonType.LessThan => " < ",
                            BooleanComparisonType.GreaterThanOrEqualTo or BooleanComparisonType.NotLessThan => " >= ",
                            BooleanComparisonType.LessThanOrEqualTo or BooleanComparisonType.NotGreaterThan => " <= ",
                            _ => throw NotSupported(c)
                        };
                        string coll = Collate(x, y);
                        return x.S + op + (coll == "" ? y.S : "(" + y.S + ")" + coll);
                    }
                case BooleanBinaryExpression bb:
                    return Bool(bb.FirstExpression, sc) + (bb.BinaryExpressionType == BooleanBinaryExpressionType.And ? " AND " : " OR ") + Bool(bb.SecondExpression, sc);
                case BooleanNotExpression bn: return "NOT (" + Bool(bn.Expression, sc) + ")";
                case BooleanParenthesisExpression bp: return "(" + Bool(bp.Expression, sc) + ")";
                case BooleanIsNullExpression bi: return Expr(bi.Expression, sc).S + (bi.IsNot ? " IS NOT NULL" : " IS NULL");
                case ExistsPredicate ep: return "EXISTS (" + Query(ep.Subquery.QueryExpression, sc).Sql + ")";
                case InPredicate ip:
                    {
                        var x = Expr(ip.Expression, sc);
                        string list;
                        bool str;
                        if (ip.Subquery != null)
                        {
                            var q = Query(ip.Subquery.QueryExpression, sc);
                            if (q.Cols.Count != 1) throw new TsqlException(116, "Only one expression can be specified in the select list when the subquery is not introduced with EXISTS.");
                            var ct = q.Cols[0].Type;
                            if (x.T.IsStr && (ct.IsNum || ct.IsDate)) x = Cast(x, ct);
                            else if (ct.IsStr && (x.T.IsNum || x.T.IsDate))
                                q.Sql = "SELECT " + Cast(new X("\"c\"", ct), x.T).S + " FROM (" + Renamed(q.Sql, new List<string> { "c" }) + ")";
                            str = x.T.IsStr && ct.IsStr;
                            list = q.Sql;
                        }
                        else
                        {
                            var vals = ip.Values.Select(v => Expr(v, sc)).ToList();
                            var other = vals.FirstOrDefault(v => v.T.IsNum || v.T.IsDate);
                            if (x.T.IsStr && other.T != null) x = Cast(x, other.T);
                            str = x.T.IsStr;
                            list = string.Join(", ", vals.Select(v => v.T.IsStr && (x.T.IsNum || x.T.IsDate) ? Cast(v, x.T).S : v.S));
                        }
                        return (str ? "(" + x.S + ") COLLATE TSQL" : x.S) + (ip.NotDefined ? " NOT IN (" : " IN (") + list + ")";
                    }
                case LikePredicate lp:
                    {
                        var x = Str(Expr(lp.FirstExpression, sc)); var p = Str(Expr(lp.SecondExpression, sc));
                        string call = "tsql_like(" + x.S + ", " + p.S + (lp.EscapeExpression != null ? ", " + Expr(lp.EscapeExpression, sc).S : "") + ")";
                        return lp.NotDefined ? "NOT " + call : call;
                    }
                case BooleanTernaryExpression bt:
                    {
                        var x = Expr(bt.FirstExpression, sc);
                        var (x1, lo) = Coerce(x, Expr(bt.SecondExpression, sc));
                        var (x2, hi) = Coerce(x1, Expr(bt.ThirdExpression, sc));
                        string coll = Collate(x2, lo) != "" && Collate(x2, hi) != "" ? " COLLATE TSQL" : "";
                        return (coll == "" ? x2.S : "(" + x2.S + ")" + coll) + (bt.TernaryExpressionType == BooleanTernaryExpressionType.NotBetween ? " NOT BETWEEN " : " BETWEEN ") + lo.S + " AND " + hi.S;
                    }
                case SubqueryComparisonPredicate sp:
                    {
                        var x = Expr(sp.Expression, sc);
                        var q = Query(sp.Subquery.QueryExpression, sc);
                        string op = sp.ComparisonType switch
                        {
                            BooleanComparisonType.Equals => " = ", BooleanComparisonType.GreaterThan => " > ", BooleanComparisonType.LessThan => " < ",
                            BooleanComparisonType.GreaterThanOrEqualTo => " >= ", BooleanComparisonType.LessThanOrEqualTo => " <= ", _ => " <> "
                        };
                        string from = " FROM (" + Renamed(q.Sql, new List<string> { "c" }) + ") AS __s WHERE ";
                        return sp.SubqueryComparisonPredicateType == SubqueryComparisonPredicateType.All
                            ? "NOT EXISTS (SELECT 1" + from + "NOT (" + x.S + op + "__s.c))"
                            : "EXISTS (SELECT 1" + from + x.S + op + "__s.c)";
                    }
                default: throw NotSupported(b);
            }
        }
    }
}
