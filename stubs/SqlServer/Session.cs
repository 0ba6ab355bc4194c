// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// A connection's session: runs T-SQL batches statement by statement, with control flow,
// variables, dynamic SQL and transactions done here, queries and changes translated to SQLite,
// and DDL kept in the catalog tables.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.Data.Sqlite;
using Microsoft.SqlServer.TransactSql.ScriptDom;

namespace SqlServerStandIn
{
    sealed class Var
    {
        public SqlType Type; public object Value;
        public Var(SqlType t, object v = null) { Type = t; Value = v; }
    }

    sealed class Param
    {
        public string Name; public SqlType Type; public object Value; public bool Output, Default;
    }

    sealed class BreakSignal : Exception { }
    sealed class ContinueSignal : Exception { }
    sealed class ReturnSignal : Exception { }

    sealed partial class Session : IDisposable
    {
        public string Login = "sa", Host = "", App = "", DbName, LoginDb;
        public TsqlException Pending;
        SqliteConnection cn;
        Db db;
        readonly Translator tx;
        readonly Dictionary<string, TableInfo> cache = new Dictionary<string, TableInfo>(StringComparer.OrdinalIgnoreCase);
        int cacheVersion = -1;
        readonly Dictionary<string, TableInfo> temps = new Dictionary<string, TableInfo>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, TableInfo> ctes = new Dictionary<string, TableInfo>(StringComparer.OrdinalIgnoreCase);
        readonly HashSet<string> identityInsert = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        Dictionary<string, Var> vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
        public int TranCount;
        public long TranId;
        static long tranIds, sessionIds;
        readonly long id = System.Threading.Interlocked.Increment(ref sessionIds);
        long rowCount, lastIdentity;
        bool noCount;
        /// <summary>
        /// Starts at dmy, where a server whose default language is us_english starts at mdy; SET
        /// DATEFORMAT and SET LANGUAGE change it.
        /// </summary>
        string dateFormat = "dmy";
        TsqlException lastError;
        TokenWriter w;
        bool inProc;
        static readonly TSql160Parser parser = new TSql160Parser(true);

        public Session() { tx = new Translator(this); lock (live) live.Add(this); }

        public void Open(string name)
        {
            if (string.IsNullOrEmpty(name)) name = "master";
            var d = Db.Get(name);
            var c = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = d.Path, Pooling = false }.ToString());
            c.Open();
            if (!File.Exists(d.LogPath)) File.CreateSymbolicLink(d.LogPath, System.IO.Path.GetFileName(d.Path) + "-wal");
            Functions.Register(c, this);
            Catalog.Prepare(c, d.Name);
            cn?.Dispose();
            cn = c; db = d; DbName = d.Name;
            cache.Clear(); temps.Clear(); cacheVersion = -1;
        }

        public void Dispose()
        {
            lock (live) live.Remove(this);
            try { if (TranCount > 0) Exec("ROLLBACK"); } catch { }
            cn?.Dispose();
            ended.Set();
        }

        // ---------- requests ----------

        public void Batch(string text, List<Param> ps, TokenWriter writer, bool rpc)
        {
            w = writer; inProc = rpc; Conv.DateFormat = dateFormat;
            var saved = vars;
            vars = new Dictionary<string, Var>(StringComparer.OrdinalIgnoreCase);
            if (ps != null) foreach (var p in ps) vars[p.Name.StartsWith("@") ? p.Name : "@" + p.Name] = new Var(p.Type, p.Value);
            try
            {
                if (text.IndexOf("databases", StringComparison.OrdinalIgnoreCase) >= 0 || text.IndexOf("DB_ID", StringComparison.OrdinalIgnoreCase) >= 0 || text.IndexOf("sysprocesses", StringComparison.OrdinalIgnoreCase) >= 0)
                    Catalog.RefreshDatabases(cn);
                RunText(text);
            }
            catch (TsqlException ex) { Error(ex); }
            catch (Exception ex) when (!(ex is ReturnSignal || ex is BreakSignal || ex is ContinueSignal))
            {
                Console.Error.WriteLine(ex);
                Error(new TsqlException(50000, "The SQL Server stand-in could not run this batch: " + ex.Message));
            }
            catch (ReturnSignal) { }
            catch (BreakSignal) { }
            catch (ContinueSignal) { }
            finally
            {
                vars = saved;
                foreach (var tv in temps.Keys.Where(k => k.StartsWith("@")).ToList()) { try { Exec("DROP TABLE IF EXISTS temp." + Q(tv)); } catch { } temps.Remove(tv); }
            }
            // RPC requests always report return status 0; SQL Server sends the value the procedure
            // gave to RETURN.
            if (rpc) w.ReturnStatus(0);
            w.Done(0, 0, 0, rpc ? TokenWriter.DoneProc : TokenWriter.DoneToken, false);
        }

        void Error(TsqlException ex)
        {
            lastError = ex;
            w.Error(ex.Number, ex.Message, ex.Severity, ex.State);
            w.Done(TokenWriter.DoneError, 0, 0, inProc ? TokenWriter.DoneInProc : TokenWriter.DoneToken, false);
        }

        void RunText(string text)
        {
            IList<ParseError> errs;
            TSqlScript script;
            lock (parser) script = (TSqlScript)parser.Parse(new StringReader(text), out errs);
            if (errs.Count > 0)
            {
                var e = errs[0];
                // Every parse error is reported as number 102 with the parser's text; SQL Server
                // uses other numbers too, such as 156 for a misplaced keyword.
                throw new TsqlException(102, e.Message.EndsWith(".") ? e.Message : e.Message + ".", 15);
            }
            foreach (var b in script.Batches) Run(b.Statements);
        }

        public void BeginTran(TokenWriter writer)
        {
            if (TranCount == 0) { Exec("BEGIN"); TranId = System.Threading.Interlocked.Increment(ref tranIds); writer.EnvTran(8, TranId); }
            TranCount++;
            writer.Done(0, 0, 0, TokenWriter.DoneToken, false);
        }

        public void EndTran(bool commit, TokenWriter writer)
        {
            try
            {
                if (TranCount == 0) throw new TsqlException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                if (!commit || TranCount == 1) { Finish(commit, writer); }
                else TranCount--;
                writer.Done(0, 0, 0, TokenWriter.DoneToken, false);
            }
            catch (TsqlException ex) { w = writer; inProc = false; Error(ex); w.Done(0, 0, 0, TokenWriter.DoneToken, false); }
        }

        void Finish(bool commit, TokenWriter writer)
        {
            try { Exec(commit ? "COMMIT" : "ROLLBACK"); }
            catch (SqliteException ex) when (!commit && ex.Message.Contains("no transaction is active")) { }
            catch (SqliteException ex) { throw Map(ex); }
            finally
            {
                TranCount = 0;
                if (!commit) db.Version++;
                writer.EnvTran(commit ? 9 : 10, TranId);
            }
        }

        // Connection reset before a pooled connection is handed out again.
        public void Reset()
        {
            if (TranCount > 0) { try { Exec("ROLLBACK"); } catch { } TranCount = 0; db.Version++; }
            foreach (var t in temps.Keys.ToList()) { try { Exec("DROP TABLE IF EXISTS temp." + Q(t)); } catch { } }
            // The date order goes back to dmy, not to the default language that CREATE LOGIN
            // recorded for the login; SQL Server restores the login's language on reset.
            temps.Clear(); identityInsert.Clear(); cursors.Clear(); noCount = false; dateFormat = "dmy";
            if (!DbName.Equals(LoginDb, StringComparison.OrdinalIgnoreCase)) Open(LoginDb);
        }

        // ---------- statements ----------

        // Errors that end only the statement that raised them; the batch goes on, as in SQL Server.
        static readonly HashSet<int> StatementErrors = new HashSet<int> { 2627, 2601, 515, 547, 8152, 8134, 3701, 3728, 1505 };
        int tryDepth;
        TsqlException stmtError, prevStmtError;

        void Run(IList<TSqlStatement> list)
        {
            foreach (var st in list)
            {
                try { Run(st); }
                catch (TsqlException ex) when (tryDepth == 0 && StatementErrors.Contains(ex.Number) && !(st is IfStatement || st is WhileStatement || st is BeginEndBlockStatement || st is TryCatchStatement))
                {
                    Error(ex);
                    stmtError = ex;
                }
            }
        }

        void Run(TSqlStatement st)
        {
            Pending = null;
            ctes.Clear();
            prevStmtError = stmtError;
            stmtError = null;
            switch (st)
            {
                case IfStatement ifs:
                    if (Test(ifs.Predicate)) Run(ifs.ThenStatement);
                    else if (ifs.ElseStatement != null) Run(ifs.ElseStatement);
                    break;
                case WhileStatement ws:
                    while (Test(ws.Predicate))
                    {
                        try { Run(ws.Statement); }
                        catch (BreakSignal) { break; }
                        catch (ContinueSignal) { }
                    }
                    break;
                case BeginEndBlockStatement be: Run(be.StatementList.Statements); break;
                case TryCatchStatement tc:
                    {
                        TsqlException caught = null;
                        tryDepth++;
                        try { Run(tc.TryStatements.Statements); }
                        catch (TsqlException ex) { caught = ex; }
                        finally { tryDepth--; }
                        if (caught == null) break;
                        lastError = caught;
                        vars["ERROR_MESSAGE"] = new Var(SqlType.NVarChar, caught.Message);
                        vars["ERROR_NUMBER"] = new Var(SqlType.Int, (long)caught.Number);
                        Run(tc.CatchStatements.Statements);
                        break;
                    }
                case BreakStatement: throw new BreakSignal();
                case ContinueStatement: throw new ContinueSignal();
                // A value given to RETURN is not evaluated here.
                case ReturnStatement: throw new ReturnSignal();
                case DeclareVariableStatement dv:
                    foreach (var d in dv.Declarations)
                    {
                        if (vars.ContainsKey(d.VariableName.Value))
                            throw new TsqlException(134, "The variable name '" + d.VariableName.Value + "' has already been declared. Variable names must be unique within a query batch or stored procedure.");
                        var t = TypeOf(d.DataType, false);
                        vars[d.VariableName.Value] = new Var(t, d.Value == null ? null : Conv.To(Eval(d.Value, out var st0), t, st0));
                    }
                    break;
                case DeclareTableVariableStatement dt:
                    CreateTable(dt.Body.VariableName.Value, dt.Body.Definition, true);
                    break;
                case SetVariableStatement sv: SetVar(sv.Variable.Name, sv.AssignmentKind, sv.Expression); break;
                case SelectStatement sel: Select(sel); break;
                case InsertStatement ins: Count(Insert(ins.InsertSpecification, ins.WithCtesAndXmlNamespaces), 0xC3); break;
                case UpdateStatement up: Count(Update(up.UpdateSpecification, up.WithCtesAndXmlNamespaces), 0xC5); break;
                case DeleteStatement del: Count(Delete(del.DeleteSpecification, del.WithCtesAndXmlNamespaces), 0xC4); break;
                case TruncateTableStatement tt:
                    {
                        var t = Table(tt.TableName, true);
                        Exec("DELETE FROM " + t.SqlName);
                        lock (db.Identity) db.Identity.Remove(IdentKey(t));
                        break;
                    }
                case CreateTableStatement ct: CreateTable(Name(ct.SchemaObjectName), ct.Definition, false); break;
                case AlterTableAddTableElementStatement at: AlterAdd(at); break;
                case AlterTableAlterColumnStatement ac: AlterColumn(ac); break;
                case AlterTableDropTableElementStatement ad: AlterDrop(ad); break;
                // ALTER TABLE ... CHECK or NOCHECK CONSTRAINT is accepted and does nothing; SQL
                // Server enables or disables the constraint.
                case AlterTableConstraintModificationStatement: break;
                case DropTableStatement dt: foreach (var o in dt.Objects) DropTable(o, dt.IsIfExists); break;
                case CreateIndexStatement ci: CreateIndex(ci); break;
                case DropIndexStatement di: DropIndex(di); break;
                case CreateViewStatement cv: CreateView(cv.SchemaObjectName, cv.Columns, cv.SelectStatement, false, st); break;
                case AlterViewStatement av: CreateView(av.SchemaObjectName, av.Columns, av.SelectStatement, true, st); break;
                case DropViewStatement dv: foreach (var o in dv.Objects) DropObject(o, "V", dv.IsIfExists); break;
                case ExecuteStatement ex: Execute(ex.ExecuteSpecification); break;
                case BackupDatabaseStatement bd: Backup(bd); break;
                case RestoreStatement rs: Restore(rs); break;
                case KillStatement ks: KillSession(ks); break;
                case PrintStatement pr: w.Info(0, Conv.ToText(Eval(pr.Expression, out var pt), pt) ?? "", 0); break;
                case BeginTransactionStatement:
                    if (TranCount == 0) { Exec("BEGIN"); TranId = System.Threading.Interlocked.Increment(ref tranIds); w.EnvTran(8, TranId); }
                    TranCount++;
                    break;
                case CommitTransactionStatement:
                    if (TranCount == 0) throw new TsqlException(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                    if (TranCount == 1) Finish(true, w); else TranCount--;
                    break;
                case RollbackTransactionStatement:
                    if (TranCount == 0) throw new TsqlException(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.");
                    // Any ROLLBACK, even ROLLBACK TRANSACTION with a savepoint name, undoes the
                    // whole transaction; SQL Server rolls back only to the savepoint.
                    Finish(false, w);
                    break;
                // SAVE TRANSACTION is accepted but sets no savepoint, unlike SQL Server.
                case SaveTransactionStatement: break;
                case UseStatement us:
                    if (!Db.Names().Contains(us.DatabaseName.Value, StringComparer.OrdinalIgnoreCase) && !us.DatabaseName.Value.Equals("master", StringComparison.OrdinalIgnoreCase))
                        throw new TsqlException(911, "Database '" + us.DatabaseName.Value + "' does not exist. Make sure that the name is entered correctly.");
                    // The database already open keeps its connection, and with it an open transaction.
                    if (!us.DatabaseName.Value.Equals(DbName, StringComparison.OrdinalIgnoreCase)) Open(us.DatabaseName.Value);
                    w.EnvDatabase(DbName);
                    break;
                case CreateLoginStatement cl: CreateLogin(cl); break;
                case CreateUserStatement cu: CreateUser(cu); break;
                case CreateDatabaseStatement cd:
                    {
                        string n = cd.DatabaseName.Value;
                        if (Db.Names().Contains(n, StringComparer.OrdinalIgnoreCase)) throw new TsqlException(1801, "Database '" + n + "' already exists. Choose a different database name.");
                        // File, size and collation options of CREATE DATABASE are ignored here.
                        using (var c = new SqliteConnection("Data Source=" + Db.Get(n).Path + ";Pooling=False")) { c.Open(); Functions.Register(c, this); Catalog.Prepare(c, n); }
                        break;
                    }
                case PredicateSetStatement ps:
                    // Only NOCOUNT is honoured; other SET options such as XACT_ABORT, ANSI_NULLS
                    // or QUOTED_IDENTIFIER are accepted and ignored, where SQL Server applies
                    // them.
                    if ((ps.Options & SetOptions.NoCount) != 0) noCount = ps.IsOn;
                    break;
                case SetCommandStatement sc:
                    foreach (var c in sc.Commands.OfType<GeneralSetCommand>())
                    {
                        string v = (c.Parameter as Literal)?.Value ?? (c.Parameter as IdentifierLiteral)?.Value ?? "";
                        if (c.CommandType == GeneralSetCommandType.DateFormat) dateFormat = v.ToLowerInvariant();
                        else if (c.CommandType == GeneralSetCommandType.Language) dateFormat = v.StartsWith("us_english", StringComparison.OrdinalIgnoreCase) || v.Equals("english", StringComparison.OrdinalIgnoreCase) ? "mdy" : "dmy";
                    }
                    Conv.DateFormat = dateFormat;
                    break;
                // Isolation level, TEXTSIZE, ROWCOUNT and STATISTICS settings are ignored; in SQL
                // Server, SET ROWCOUNT for one caps the rows later statements return or change.
                case SetTransactionIsolationLevelStatement: case SetTextSizeStatement: case SetRowCountStatement: case SetStatisticsStatement: case LabelStatement: break;
                case SetIdentityInsertStatement si:
                    {
                        var t = Table(si.Table, true);
                        if (si.IsOn) identityInsert.Add(t.Name); else identityInsert.Remove(t.Name);
                        break;
                    }
                // Only WAITFOR DELAY is run; WAITFOR TIME falls to the unsupported-statement
                // error.
                case WaitForStatement wf when wf.WaitForOption == WaitForOption.Delay:
                    System.Threading.Thread.Sleep(TimeSpan.Parse(Conv.ToText(Eval(wf.Parameter, out var wt), wt), CultureInfo.InvariantCulture));
                    break;
                case RaiseErrorStatement re: RaiseError(re); break;
                case DeclareCursorStatement dc: DeclareCursor(dc); break;
                case CursorStatement cs: CursorStatement(cs); break;
                case AlterIndexStatement ai: AlterIndex(ai); break;
                case DbccStatement dbcc: Dbcc(dbcc); break;
                case ThrowStatement th:
                    // THROW with no arguments rethrows the last error this session recorded,
                    // wherever it stands; SQL Server allows it only inside a CATCH block.
                    if (th.ErrorNumber == null) throw lastError ?? new TsqlException(10704, "To rethrow an error, a THROW statement must be used inside a CATCH block. Insert the THROW statement inside a CATCH block, or add error parameters to the THROW statement.");
                    throw new TsqlException((int)Conv.ToDecimal(Eval(th.ErrorNumber, out _)), Conv.ToText(Eval(th.Message, out var mt), mt), 16, (byte)Conv.ToDecimal(Eval(th.State, out _)));
                default:
                    throw new TsqlException(40517, "Keyword or statement option '" + st.GetType().Name.Replace("Statement", "").ToUpperInvariant() + "' is not supported in this version of SQL Server.");
            }
        }

        void Count(long n, int cmd)
        {
            rowCount = n;
            if (!noCount) w.Done(TokenWriter.DoneCount, cmd, n, inProc ? TokenWriter.DoneInProc : TokenWriter.DoneToken, true);
        }

        void RaiseError(RaiseErrorStatement re)
        {
            string msg = Conv.ToText(Eval(re.FirstParameter, out var mt), mt);
            int sev = (int)Conv.ToDecimal(Eval(re.SecondParameter, out _));
            var args = re.OptionalParameters.Select(p => Eval(p, out _)).ToList();
            int ai = 0;
            msg = System.Text.RegularExpressions.Regex.Replace(msg, "%[-+ 0#]*\\d*(?:\\.\\d+)?[sdiuoxX]", m => ai < args.Count ? Conv.ToText(args[ai++], Conv.TypeOf(args[ai - 1])) : "(null)");
            // The number is always 50000, a numeric message id is used as the text itself, the
            // state argument and WITH options are ignored, and severity above 16 is lowered to 16;
            // SQL Server looks up message ids, keeps the given state and reports severities 17 and
            // 18 as given.
            if (sev < 11) w.Info(50000, msg, (byte)sev);
            else throw new TsqlException(50000, msg, (byte)Math.Min(sev, 16));
        }

        // ---------- variables and evaluation ----------

        public X VarRef(string name)
        {
            if (!vars.TryGetValue(name, out var v)) throw new TsqlException(137, "Must declare the scalar variable \"" + name + "\".");
            return new X(ParamName(name), v.Type);
        }

        public X GlobalVar(string name)
        {
            string n = name.ToUpperInvariant();
            object val;
            SqlType t = SqlType.Int;
            switch (n)
            {
                case "@@ROWCOUNT": val = rowCount; break;
                case "@@IDENTITY": val = lastIdentity == 0 ? null : (object)lastIdentity; t = new SqlType("numeric", 0, 38, 0); break;
                case "@@TRANCOUNT": val = (long)TranCount; break;
                case "@@ERROR": val = prevStmtError == null ? 0L : (long)prevStmtError.Number; break;
                case "@@SPID": val = 50 + id; t = new SqlType("smallint"); break;
                // @@VERSION, @@SERVERNAME and @@SERVICENAME are fixed strings here; @@SERVERNAME
                // in SQL Server gives the server's own name.
                case "@@VERSION": val = "Microsoft SQL Server 2019 (stand-in)"; t = SqlType.NVarChar; break;
                case "@@SERVERNAME": case "@@SERVICENAME": val = "MSSQLSERVER"; t = SqlType.SysName; break;
                case "@@LANGID": val = dateFormat == "mdy" ? 0L : 7L; t = new SqlType("smallint"); break;
                case "@@LANGUAGE": val = dateFormat == "mdy" ? "us_english" : "Português"; t = SqlType.SysName; break;
                // @@DATEFIRST is always 7, as neither SET DATEFIRST nor the language's first day
                // is followed.
                case "@@DATEFIRST": val = 7L; t = new SqlType("tinyint"); break;
                case "@@FETCH_STATUS": val = fetchStatus; break;
                case "ERROR_MESSAGE": case "ERROR_NUMBER":
                    if (vars.TryGetValue(n, out var ev)) return new X(ParamName(n), ev.Type);
                    return new X("NULL", n == "ERROR_NUMBER" ? SqlType.Int : SqlType.NVarChar);
                default: throw new TsqlException(195, "'" + name + "' is not a recognized built-in function name.");
            }
            vars[n] = new Var(t, val);
            return new X(ParamName(n), t);
        }

        static string ParamName(string name)
        {
            var sb = new StringBuilder("@v_");
            foreach (char c in name.TrimStart('@').ToUpperInvariant()) sb.Append(char.IsLetterOrDigit(c) && c < 128 ? c : '_');
            return sb.Append('_').Append(name.StartsWith("@@") ? "g" : "").ToString();
        }

        bool Test(BooleanExpression b)
        {
            string sql = "SELECT CASE WHEN " + tx.Bool(b, new Scope(null)) + " THEN 1 ELSE 0 END";
            return Convert.ToInt64(QueryScalar(sql)) == 1;
        }

        public object Eval(ScalarExpression e, out SqlType t)
        {
            var x = tx.Expr(e, new Scope(null));
            t = x.T;
            return QueryScalar("SELECT " + x.S);
        }

        void SetVar(string name, AssignmentKind kind, ScalarExpression e)
        {
            if (!vars.TryGetValue(name, out var v)) throw new TsqlException(137, "Must declare the scalar variable \"" + name + "\".");
            object val = Eval(e, out var t);
            if (kind != AssignmentKind.Equals) { val = Compound(v, val, t, kind); t = v.Type; }
            v.Value = Conv.To(val, v.Type, t);
        }

        object Compound(Var v, object val, SqlType t, AssignmentKind kind)
        {
            if (v.Value == null || val == null) return null;
            if (kind == AssignmentKind.AddEquals && v.Type.IsStr) return Conv.ToText(v.Value, v.Type) + Conv.ToText(val, t);
            decimal a = Conv.ToDecimal(v.Value), b = Conv.ToDecimal(val);
            decimal r = kind switch
            {
                AssignmentKind.AddEquals => a + b, AssignmentKind.SubtractEquals => a - b, AssignmentKind.MultiplyEquals => a * b,
                AssignmentKind.DivideEquals => b == 0 ? throw new TsqlException(8134, "Divide by zero error encountered.") : v.Type.IsInt ? Math.Truncate(a / b) : a / b,
                AssignmentKind.ModEquals => a % b, _ => throw new TsqlException(40517, "Keyword or statement option '" + kind + "' is not supported in this version of SQL Server.")
            };
            return (double)r;
        }

        public SqlType TypeOf(DataTypeReference dt, bool inCast)
        {
            switch (dt)
            {
                case SqlDataTypeReference sd:
                    {
                        int? a = null, b = null;
                        if (sd.Parameters.Count > 0) a = sd.Parameters[0] is MaxLiteral ? -1 : int.Parse(sd.Parameters[0].Value, CultureInfo.InvariantCulture);
                        if (sd.Parameters.Count > 1) b = int.Parse(sd.Parameters[1].Value, CultureInfo.InvariantCulture);
                        return SqlType.Make(sd.Name.BaseIdentifier.Value, a, b, inCast);
                    }
                case UserDataTypeReference ud:
                    {
                        int? a = ud.Parameters.Count > 0 ? (ud.Parameters[0] is MaxLiteral ? -1 : int.Parse(ud.Parameters[0].Value, CultureInfo.InvariantCulture)) : (int?)null;
                        return SqlType.Make(ud.Name.BaseIdentifier.Value, a, null, inCast);
                    }
                case XmlDataTypeReference: return new SqlType("xml", -1);
                default: throw new TsqlException(2715, "Column, parameter, or variable #1: Cannot find data type.");
            }
        }

        // ---------- SQLite access ----------

        SqliteCommand Cmd(string sql)
        {
            var c = cn.CreateCommand();
            c.CommandText = sql;
            foreach (var kv in vars)
                c.Parameters.AddWithValue(ParamName(kv.Key), Store(kv.Value.Value));
            return c;
        }

        static object Store(object v) => v ?? DBNull.Value;

        public void Exec(string sql)
        {
            using var c = cn.CreateCommand();
            c.CommandText = sql;
            c.ExecuteNonQuery();
        }

        int NonQuery(string sql)
        {
            try { using var c = Cmd(sql); return c.ExecuteNonQuery(); }
            catch (SqliteException ex) { throw Map(ex); }
        }

        object QueryScalar(string sql)
        {
            try
            {
                using var c = Cmd(sql);
                var r = c.ExecuteScalar();
                return r is DBNull ? null : r;
            }
            catch (SqliteException ex) { throw Map(ex); }
        }

        List<object[]> Rows(string sql)
        {
            try
            {
                using var c = Cmd(sql);
                using var r = c.ExecuteReader();
                var rows = new List<object[]>();
                while (r.Read())
                {
                    var row = new object[r.FieldCount];
                    for (int i = 0; i < row.Length; i++) row[i] = r.IsDBNull(i) ? null : r.GetValue(i);
                    rows.Add(row);
                }
                return rows;
            }
            catch (SqliteException ex) { throw Map(ex); }
        }

        // SQLite's errors as the SQL Server errors they stand for.
        TsqlException Map(SqliteException ex)
        {
            if (Pending != null) { var p = Pending; Pending = null; return p; }
            string m = ex.Message;
            var rx = System.Text.RegularExpressions.Regex.Match(m, @"no such table: (?:\w+\.)?(.+?)'?\.?$");
            if (rx.Success) return new TsqlException(208, "Invalid object name '" + rx.Groups[1].Value.Trim('\'') + "'.");
            rx = System.Text.RegularExpressions.Regex.Match(m, @"no such column: (.+?)'?\.?$");
            if (rx.Success) return rx.Groups[1].Value.Contains('.')
                ? new TsqlException(4104, "The multi-part identifier \"" + rx.Groups[1].Value.Trim('\'') + "\" could not be bound.")
                : new TsqlException(207, "Invalid column name '" + rx.Groups[1].Value.Trim('\'') + "'.");
            rx = System.Text.RegularExpressions.Regex.Match(m, @"UNIQUE constraint failed: ([^.]+)\.");
            if (rx.Success)
            {
                string table = rx.Groups[1].Value;
                var k = Catalog.Scalar(cn, "SELECT name || '|' || type FROM __obj WHERE parent = (SELECT id FROM __obj WHERE name = @t AND type = 'U') AND type IN ('PK','UQ','IX') AND (type <> 'IX' OR def = 'UNIQUE') ORDER BY type = 'PK' DESC LIMIT 1", ("@t", table)) as string;
                var parts = (k ?? "PK|PK").Split('|');
                // Duplicate-key messages always name the table under schema dbo, whatever schema
                // SQL Server would report.
                return parts[1] == "IX"
                    ? new TsqlException(2601, "Cannot insert duplicate key row in object 'dbo." + table + "' with unique index '" + parts[0] + "'.", 14)
                    : new TsqlException(2627, "Violation of " + (parts[1] == "PK" ? "PRIMARY KEY" : "UNIQUE KEY") + " constraint '" + parts[0] + "'. Cannot insert duplicate key in object 'dbo." + table + "'.", 14);
            }
            if (ex.SqliteErrorCode == 5 || ex.SqliteErrorCode == 6) return new TsqlException(1222, "Lock request time out period exceeded.");
            if (m.Contains("ambiguous column name")) return new TsqlException(209, "Ambiguous column name '" + m.Substring(m.LastIndexOf(':') + 1).Trim().TrimEnd('\'', '.') + "'.");
            if (m.Contains("syntax error")) return new TsqlException(102, "Incorrect syntax: " + m);
            return new TsqlException(50000, m);
        }

        static string Q(string id) => Catalog.Q(id);
        static string Lit(string v) => "'" + v.Replace("'", "''") + "'";

        // ---------- names and objects ----------

        static string Name(SchemaObjectName n) => n.BaseIdentifier.Value;

        public static string BaseName(string n)
        {
            var parts = n.Split('.');
            return parts[parts.Length - 1].Trim().TrimStart('[').TrimEnd(']');
        }

        public long ObjectId(string name)
        {
            string b = BaseName(name);
            if (b.StartsWith("#")) return temps.TryGetValue(b, out var t) ? -1000 - Math.Abs(t.Id) : 0;
            var o = Catalog.Scalar(cn, "SELECT id FROM __obj WHERE name = @n AND type <> 'IX'", ("@n", b));
            if (o != null) return (long)o;
            var parts = name.Split('.');
            if (parts.Length > 1 && Catalog.View(parts[parts.Length - 2].Trim('[', ']'), b) != null) return -100 - Array.FindIndex(Catalog.Views, v => v.Name.EndsWith("." + b, StringComparison.OrdinalIgnoreCase));
            return 0;
        }

        void Touch() { db.Version++; cache.Clear(); cacheVersion = db.Version; }

        public TableInfo Table(SchemaObjectName n, bool mustExist)
        {
            string name = n.BaseIdentifier.Value;
            string dbn = n.DatabaseIdentifier?.Value, schema = n.SchemaIdentifier?.Value;
            if (name.StartsWith("#") || name.StartsWith("@"))
            {
                if (temps.TryGetValue(name, out var t)) return t;
                if (mustExist) throw new TsqlException(208, "Invalid object name '" + name + "'.");
                return null;
            }
            var view = Catalog.View(schema, name);
            if (view?.Name == "sys.dm_db_index_physical_stats") throw new TsqlException(216, "Parameters were not supplied for the function 'sys.dm_db_index_physical_stats'.");
            if (view != null) return view;
            // Names in another database are refused; SQL Server resolves three-part names across
            // databases.
            if (dbn != null && !dbn.Equals(DbName, StringComparison.OrdinalIgnoreCase))
                throw new TsqlException(40515, "Reference to database and/or server name in '" + dbn + "." + (schema ?? "") + "." + name + "' is not supported in this version of SQL Server.");
            if (schema == null && ctes.TryGetValue(name, out var cte)) return cte;
            if (cacheVersion != db.Version) { cache.Clear(); cacheVersion = db.Version; }
            if (!cache.TryGetValue(name, out var ti))
            {
                ti = Catalog.Load(cn, name);
                if (ti != null) cache[name] = ti;
            }
            if (ti == null && mustExist) throw new TsqlException(208, "Invalid object name '" + name + "'.");
            return ti;
        }

        TableInfo UserTable(SchemaObjectName n)
        {
            var t = Table(n, true);
            if (t.Kind == "S") throw new TsqlException(259, "Ad hoc updates to system catalogs are not allowed.");
            return t;
        }

        string IdentKey(TableInfo t) => t.Kind == "T" ? "#" + id + "/" + t.Name : t.Name;

        public long NextIdentity(string key, long seed, long incr)
        {
            lock (db.Identity)
            {
                long v = db.Identity.TryGetValue(key, out long cur) ? cur + incr : seed;
                db.Identity[key] = v;
                lastIdentity = v;
                return v;
            }
        }

        public object IdentityCurrent(string name)
        {
            lock (db.Identity) return db.Identity.TryGetValue(BaseName(name), out long v) ? (object)v : null;
        }

        // Identity counters start from what the table holds when first used after a start.
        void PrimeIdentity(TableInfo t, ColInfo c)
        {
            string key = IdentKey(t);
            lock (db.Identity) if (db.Identity.ContainsKey(key)) return;
            var max = Catalog.Scalar(cn, "SELECT max(" + Q(c.Name) + ") FROM " + t.SqlName);
            lock (db.Identity) if (max != null && !db.Identity.ContainsKey(key)) db.Identity[key] = Convert.ToInt64(max);
        }

        void Savepoint(Action a)
        {
            Exec("SAVEPOINT ddl");
            try { a(); Exec("RELEASE ddl"); }
            catch (SqliteException ex) { Exec("ROLLBACK TO ddl"); Exec("RELEASE ddl"); Touch(); throw Map(ex); }
            catch { Exec("ROLLBACK TO ddl"); Exec("RELEASE ddl"); Touch(); throw; }
        }
    }
}
