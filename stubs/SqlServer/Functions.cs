// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// SQL Server's built-in functions and its case-insensitive collation, registered on each SQLite
// connection for the translated statements to call.
using System;
using System.Collections.Concurrent;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using Microsoft.Data.Sqlite;

namespace SqlServerStandIn
{
    static class Functions
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        // SQL_Latin1_General_CP1_CI_AS: case-insensitive, trailing spaces ignored.
        public static int Compare(string a, string b) => string.Compare(a.TrimEnd(' '), b.TrimEnd(' '), StringComparison.OrdinalIgnoreCase);

        static object N(object v) => v ?? DBNull.Value;
        static bool IsNull(object v) => v == null || v is DBNull;

        public static void Register(SqliteConnection cn, Session s)
        {
            cn.CreateCollation("TSQL", (a, b) => Compare(a, b));
            void F1(string name, Func<object, object> f) => cn.CreateFunction(name, (object a) => Wrap(s, () => N(f(Nul(a)))), false);
            void F2(string name, Func<object, object, object> f) => cn.CreateFunction(name, (object a, object b) => Wrap(s, () => N(f(Nul(a), Nul(b)))), false);
            void F3(string name, Func<object, object, object, object> f) => cn.CreateFunction(name, (object a, object b, object c) => Wrap(s, () => N(f(Nul(a), Nul(b), Nul(c)))), false);
            void F4(string name, Func<object, object, object, object, object> f) => cn.CreateFunction(name, (object a, object b, object c, object d) => Wrap(s, () => N(f(Nul(a), Nul(b), Nul(c), Nul(d)))), false);

            cn.CreateFunction("tsql_conv", (object v, string type, object style, string src, long tryCast) => Wrap(s, () =>
            {
                try { return N(Conv.To(Nul(v), SqlType.Parse(type), SqlType.Parse(src), IsNull(style) ? -1 : (int)(long)style)); }
                catch (TsqlException) when (tryCast != 0) { return DBNull.Value; }
            }), false);
            // Assignment of a value to a column (INSERT, UPDATE): NOT NULL, truncation, conversion.
            cn.CreateFunction("tsql_cv", (object[] a) => Wrap(s, () =>
            {
                object v = Nul(a[0]);
                if (v == null)
                {
                    if ((long)a[2] != 0)
                        throw new TsqlException(515, "Cannot insert the value NULL into column '" + a[3] + "', table '" + s.DbName + ".dbo." + a[4] + "'; column does not allow nulls. " + a[5] + " fails.");
                    return DBNull.Value;
                }
                return N(Conv.To(v, SqlType.Parse((string)a[1]), SqlType.Parse((string)a[6]), -1, true));
            }), false);
            cn.CreateFunction("tsql_now", () => Conv.DateText(DateTime.Now), false);
            cn.CreateFunction("tsql_utcnow", () => Conv.DateText(DateTime.UtcNow), false);
            cn.CreateFunction("tsql_db", () => s.DbName, false);
            cn.CreateFunction("tsql_dbfile", () => s.DbPath, false);
            cn.CreateFunction("tsql_logfile", () => s.LogPath, false);
            F1("tsql_filesize", p => p != null && System.IO.File.Exists(Str(p)) ? new System.IO.FileInfo(Str(p)).Length : 0L);
            F1("tsql_nz", b => b != null && Conv.ToDouble(b) == 0 ? throw new TsqlException(8134, "Divide by zero error encountered.") : b);
            F2("tsql_left", (a, n) => a == null || n == null ? null : Sub((string)Str(a), 0, Len(n, "left")));
            F2("tsql_right", (a, n) => { if (a == null || n == null) return null; string x = Str(a); int k = Len(n, "right"); return k >= x.Length ? x : x.Substring(x.Length - k); });
            F1("tsql_upper", a => a == null ? null : Str(a).ToUpperInvariant());
            F1("tsql_lower", a => a == null ? null : Str(a).ToLowerInvariant());
            F3("tsql_replace", (a, f, r) => a == null || f == null || r == null ? null : Str(f).Length == 0 ? Str(a) :
                Regex.Replace(Str(a), Regex.Escape(Str(f)), Str(r).Replace("$", "$$"), RegexOptions.IgnoreCase));
            // An empty search string gives the start position here (1 when no start is given,
            // since IndexOf finds it at 0), where SQL Server's CHARINDEX returns 0.
            F3("tsql_charindex", (f, a, st) =>
            {
                if (f == null || a == null) return null;
                string x = Str(a), y = Str(f);
                int start = st == null ? 0 : Math.Max(0, (int)Conv.ToDouble(st) - 1);
                if (start > x.Length) return 0L;
                return (long)(x.IndexOf(y, start, StringComparison.OrdinalIgnoreCase) + 1);
            });
            // The % signs at both ends are stripped and the rest is searched for anywhere in the
            // text, so a pattern without a leading or trailing % still matches inside it: 'abc' in
            // 'xabcx' gives 2 here, where SQL Server's PATINDEX returns 0.
            F2("tsql_patindex", (p, a) => { if (p == null || a == null) return null; var m = LikeRx(Str(p).Trim('%'), null, false).Match(Str(a)); return m.Success ? (long)m.Index + 1 : 0L; });
            F2("tsql_replicate", (a, n) => a == null || n == null || Conv.ToDouble(n) < 0 ? null : string.Concat(Enumerable.Repeat(Str(a), (int)Conv.ToDouble(n))));
            F1("tsql_reverse", a => a == null ? null : new string(Str(a).Reverse().ToArray()));
            F4("tsql_stuff", (a, st, n, ins) =>
            {
                if (a == null || st == null || n == null) return null;
                string x = Str(a); int start = (int)Conv.ToDouble(st), len = (int)Conv.ToDouble(n);
                if (start < 1 || start > x.Length || len < 0) return null;
                return x.Substring(0, start - 1) + (ins == null ? "" : Str(ins)) + (start - 1 + len >= x.Length ? "" : x.Substring(start - 1 + len));
            });
            F1("tsql_char", n => { if (n == null) return null; long c = (long)Conv.ToDouble(n); return c < 0 || c > 255 ? null : Conv.Latin.GetString(new[] { (byte)c }); });
            F3("tsql_str", (v, l, d) =>
            {
                if (v == null) return null;
                int len = l == null ? 10 : (int)Conv.ToDouble(l), dec = d == null ? 0 : Math.Min(16, (int)Conv.ToDouble(d));
                string r = Math.Round(Conv.ToDecimal(v), dec, MidpointRounding.AwayFromZero).ToString("F" + dec, Inv);
                if (r.Length > len) { string r0 = Math.Round(Conv.ToDecimal(v), 0, MidpointRounding.AwayFromZero).ToString("F0", Inv); r = r0.Length <= len ? Math.Round(Conv.ToDecimal(v), Math.Max(0, len - r0.Length - 1)).ToString("F" + Math.Max(0, len - r0.Length - 1), Inv) : new string('*', len); }
                return r.PadLeft(len);
            });
            F1("tsql_isnumeric", v => v == null ? 0L : v is long || v is double ? 1L :
                decimal.TryParse(Str(v).Trim(), NumberStyles.Float | NumberStyles.AllowThousands | NumberStyles.AllowCurrencySymbol, Inv, out _) ? 1L : 0L);
            F1("tsql_isdate", v => v is string x && Conv.ParseDate(x) != null && x.Trim().Length > 0 ? 1L : 0L);
            F3("tsql_round", (v, n, f) =>
            {
                if (v == null || n == null) return null;
                int d = (int)Conv.ToDouble(n);
                bool trunc = f != null && Conv.ToDouble(f) != 0;
                if (v is long l) { if (d >= 0) return l; decimal p = (decimal)Math.Pow(10, -d); return (long)((trunc ? Math.Truncate(l / p) : Math.Round(l / p, MidpointRounding.AwayFromZero)) * p); }
                decimal x = Conv.ToDecimal(v);
                if (d >= 0) return (double)(trunc ? Math.Truncate(x * (decimal)Math.Pow(10, d)) / (decimal)Math.Pow(10, d) : Math.Round(x, Math.Min(d, 28), MidpointRounding.AwayFromZero));
                decimal q = (decimal)Math.Pow(10, -d);
                return (double)((trunc ? Math.Truncate(x / q) : Math.Round(x / q, MidpointRounding.AwayFromZero)) * q);
            });
            F1("tsql_ceiling", v => v == null ? null : v is long ? v : Math.Ceiling(Conv.ToDouble(v)));
            F1("tsql_floor", v => v == null ? null : v is long ? v : Math.Floor(Conv.ToDouble(v)));
            F1("tsql_sign", v => v == null ? null : v is long l ? (long)Math.Sign(l) : (object)(double)Math.Sign(Conv.ToDouble(v)));
            F2("tsql_power", (v, p) => v == null || p == null ? null : v is long l && p is long e && e >= 0 ? (object)(long)Math.Pow(l, e) : Math.Pow(Conv.ToDouble(v), Conv.ToDouble(p)));
            F2("tsql_datepart", (p, d) => d == null ? null : (object)(long)DatePart((string)p, Conv.ReadDate(d)));
            F2("tsql_datename", (p, d) => d == null ? null : DateName((string)p, Conv.ReadDate(d)));
            F3("tsql_dateadd", (p, n, d) => d == null || n == null ? null : Conv.DateText(DateAdd((string)p, (long)Math.Truncate(Conv.ToDouble(n)), Conv.ReadDate(d))));
            F3("tsql_datediff", (p, a, b) => a == null || b == null ? null : (object)DateDiff((string)p, Conv.ReadDate(a), Conv.ReadDate(b)));
            F2("tsql_eomonth", (d, n) => { if (d == null) return null; var x = Conv.ReadDate(d).AddMonths(n == null ? 0 : (int)Conv.ToDouble(n)); return Conv.DateText(new DateTime(x.Year, x.Month, DateTime.DaysInMonth(x.Year, x.Month))); });
            cn.CreateFunction("tsql_newid", () => Guid.NewGuid().ToString().ToUpperInvariant(), false);
            F3("tsql_ident", (k, seed, inc) => s.NextIdentity((string)k, (long)seed, (long)inc));
            F1("tsql_identcurrent", n => n == null ? null : s.IdentityCurrent(Str(n)));
            F2("tsql_like", (a, p) => a == null || p == null ? null : (object)(LikeRx(Str(p), null, true).IsMatch(Str(a).TrimEnd(' ')) ? 1L : 0L));
            F3("tsql_like", (a, p, e) => a == null || p == null ? null : (object)(LikeRx(Str(p), e == null ? null : Str(e), true).IsMatch(Str(a).TrimEnd(' ')) ? 1L : 0L));
            F2("tsql_datalength", (v, t) => v == null ? null : v is byte[] b ? b.Length : v is string x ? (long)(SqlType.Parse((string)t).IsUnicode ? x.Length * 2 : Conv.Latin.GetByteCount(x)) : (object)(long)Catalog.MaxLen(SqlType.Parse((string)t)));
            F1("tsql_basename", n => n == null ? null : Session.BaseName(Str(n)));
        }

        static object Nul(object v) => v is DBNull ? null : v;

        static string Str(object v) => v is string s ? s : v is byte[] b ? Conv.Latin.GetString(b) : Convert.ToString(v, Inv);

        static int Len(object n, string fn)
        {
            long k = (long)Conv.ToDouble(n);
            if (k < 0) throw new TsqlException(536, "Invalid length parameter passed to the " + fn + " function.");
            return (int)Math.Min(k, int.MaxValue);
        }

        static string Sub(string s, int start, int len) => start >= s.Length ? "" : s.Substring(start, Math.Min(len, s.Length - start));

        // Errors raised inside a function reach the batch as the SQL Server error they are.
        static object Wrap(Session s, Func<object> f)
        {
            try { return f(); }
            catch (TsqlException ex) { s.Pending = ex; throw; }
        }

        static readonly ConcurrentDictionary<string, Regex> likeCache = new ConcurrentDictionary<string, Regex>();

        // LIKE pattern to regular expression: % _ [abc] [a-z] [^a] and an optional escape character.
        static Regex LikeRx(string p, string esc, bool whole)
        {
            return likeCache.GetOrAdd((whole ? "1" : "0") + (esc ?? "") + "\u0001" + p, _ =>
            {
                var sb = new StringBuilder(whole ? "^" : "");
                for (int i = 0; i < p.Length; i++)
                {
                    char c = p[i];
                    if (esc != null && esc.Length > 0 && c == esc[0] && i + 1 < p.Length) { sb.Append(Regex.Escape(p[++i].ToString())); continue; }
                    if (c == '%') sb.Append(".*");
                    else if (c == '_') sb.Append('.');
                    else if (c == '[')
                    {
                        int j = p.IndexOf(']', i + 1);
                        if (j < 0) { sb.Append("\\["); continue; }
                        string set = p.Substring(i + 1, j - i - 1);
                        sb.Append('[').Append(set.StartsWith("^") ? "^" + Regex.Escape(set.Substring(1)).Replace("\\-", "-") : Regex.Escape(set).Replace("\\-", "-")).Append(']');
                        i = j;
                    }
                    else sb.Append(Regex.Escape(c.ToString()));
                }
                if (whole) sb.Append('$');
                return new Regex(sb.ToString(), RegexOptions.IgnoreCase | RegexOptions.Singleline | RegexOptions.CultureInvariant);
            });
        }

        /// <summary>
        /// Only these abbreviations and the full names pass; iso_week, microsecond and nanosecond,
        /// which SQL Server accepts, reach the default arm of the callers and raise error 155 here.
        /// </summary>
        static string Canon(string p) => p switch
        {
            "yy" or "yyyy" => "year", "qq" or "q" => "quarter", "mm" or "m" => "month", "dy" or "y" => "dayofyear", "dd" or "d" => "day",
            "wk" or "ww" => "week", "dw" or "w" => "weekday", "hh" => "hour", "mi" or "n" => "minute", "ss" or "s" => "second", "ms" => "millisecond", _ => p
        };

        static int Week(DateTime d) => (d.DayOfYear + (int)new DateTime(d.Year, 1, 1).DayOfWeek - 1) / 7 + 1;

        /// <summary>
        /// Weeks and weekdays always count from Sunday, as under SQL Server's default SET DATEFIRST
        /// 7; SET DATEFIRST has no effect here, while in SQL Server it shifts both parts.
        /// </summary>
        static int DatePart(string p, DateTime d) => Canon(p) switch
        {
            "year" => d.Year, "quarter" => (d.Month - 1) / 3 + 1, "month" => d.Month, "dayofyear" => d.DayOfYear, "day" => d.Day, "week" => Week(d),
            "weekday" => (int)d.DayOfWeek + 1, "hour" => d.Hour, "minute" => d.Minute, "second" => d.Second, "millisecond" => d.Millisecond,
            _ => throw new TsqlException(155, "'" + p + "' is not a recognized datepart option.")
        };

        /// <summary>
        /// Month and weekday names are fixed in Portuguese here whatever SET LANGUAGE says, while
        /// SQL Server's DATENAME takes them from the session language.
        /// </summary>
        static readonly string[] MonthNames = { "Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro" };
        static readonly string[] DayNames = { "Domingo", "Segunda-Feira", "Terça-Feira", "Quarta-Feira", "Quinta-Feira", "Sexta-Feira", "Sábado" };

        static string DateName(string p, DateTime d) => Canon(p) switch
        {
            "month" => MonthNames[d.Month - 1], "weekday" => DayNames[(int)d.DayOfWeek], _ => DatePart(p, d).ToString(Inv)
        };

        static DateTime DateAdd(string p, long n, DateTime d) => Canon(p) switch
        {
            "year" => d.AddYears((int)n), "quarter" => d.AddMonths((int)n * 3), "month" => d.AddMonths((int)n), "dayofyear" or "day" or "weekday" => d.AddDays(n),
            "week" => d.AddDays(n * 7), "hour" => d.AddHours(n), "minute" => d.AddMinutes(n), "second" => d.AddSeconds(n), "millisecond" => d.AddMilliseconds(n),
            _ => throw new TsqlException(155, "'" + p + "' is not a recognized datepart option.")
        };

        // DATEDIFF counts the boundaries crossed between the two dates.
        static long DateDiff(string p, DateTime a, DateTime b) => Canon(p) switch
        {
            "year" => b.Year - a.Year,
            "quarter" => (b.Year - a.Year) * 4 + (b.Month - 1) / 3 - (a.Month - 1) / 3,
            "month" => (b.Year - a.Year) * 12 + b.Month - a.Month,
            "dayofyear" or "day" or "weekday" => (long)(b.Date - a.Date).TotalDays,
            "week" => (long)((b.Date.AddDays(-(int)b.DayOfWeek) - a.Date.AddDays(-(int)a.DayOfWeek)).TotalDays / 7),
            "hour" => (long)(Trunc(b, TimeSpan.TicksPerHour) - Trunc(a, TimeSpan.TicksPerHour)).TotalHours,
            "minute" => (long)(Trunc(b, TimeSpan.TicksPerMinute) - Trunc(a, TimeSpan.TicksPerMinute)).TotalMinutes,
            "second" => (long)(Trunc(b, TimeSpan.TicksPerSecond) - Trunc(a, TimeSpan.TicksPerSecond)).TotalSeconds,
            "millisecond" => (long)(b - a).TotalMilliseconds,
            _ => throw new TsqlException(155, "'" + p + "' is not a recognized datepart option.")
        };

        static DateTime Trunc(DateTime d, long ticks) => new DateTime(d.Ticks - d.Ticks % ticks);
    }
}
