// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// SQL Server data types as the stand-in keeps them (SQLite loses declared types), and the value
// conversions SQL Server applies: CAST/CONVERT with styles, implicit conversion on insert, dates.
using System;
using System.Collections.Concurrent;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    /// <summary>
    /// Imitates SQL Server data types and conversions. SqlType parses type names, applies SQL
    /// Server's default lengths and synonyms, ranks types by precedence and derives decimal result
    /// types for arithmetic. Conv converts values held as long, double, text or byte[] to a target
    /// type, and reads and writes dates in numbered CONVERT styles.
    /// </summary>
    sealed class SqlType
    {
        public string Name;     // lower-case base name: int, varchar, decimal, datetime...
        public int Len;         // characters or bytes of (n)char/(n)varchar/binary; -1 = max
        public int Prec, Scale;

        public SqlType(string name, int len = 0, int prec = 0, int scale = 0) { Name = name; Len = len; Prec = prec; Scale = scale; }

        public static readonly SqlType Int = new SqlType("int"), BigInt = new SqlType("bigint"), Bit = new SqlType("bit"),
            Float = new SqlType("float"), DateTime = new SqlType("datetime"), Null = new SqlType("null"),
            NVarChar = new SqlType("nvarchar", 4000), VarChar = new SqlType("varchar", 8000), SysName = new SqlType("nvarchar", 128),
            Guid = new SqlType("uniqueidentifier"), VarBinary = new SqlType("varbinary", -1);

        public bool IsStr => Name is "char" or "varchar" or "nchar" or "nvarchar" or "text" or "ntext" or "xml";
        public bool IsUnicode => Name is "nchar" or "nvarchar" or "ntext" or "xml";
        public bool IsDate => Name is "datetime" or "smalldatetime" or "date" or "datetime2" or "datetimeoffset" or "time";
        public bool IsInt => Name is "tinyint" or "smallint" or "int" or "bigint" or "bit";
        public bool IsNum => IsInt || Name is "decimal" or "numeric" or "money" or "smallmoney" or "float" or "real";
        public bool IsBin => Name is "binary" or "varbinary" or "image" or "timestamp" or "rowversion";
        public bool IsNull => Name == "null";

        // SQLite column affinity that keeps values comparable the way SQL Server compares them.
        public string Affinity => IsStr || IsDate || Name == "uniqueidentifier" ? "TEXT" : IsInt ? "INTEGER" : IsNum ? "REAL" : IsBin ? "BLOB" : "";

        // Data type precedence: the higher wins in expressions that mix types.
        public int Precedence => Name switch
        {
            "sql_variant" => 27, "xml" => 26, "datetimeoffset" => 25, "datetime2" => 24, "datetime" => 23, "smalldatetime" => 22,
            "date" => 21, "time" => 20, "float" => 19, "real" => 18, "decimal" or "numeric" => 17, "money" => 16, "smallmoney" => 15,
            "bigint" => 14, "int" => 13, "smallint" => 12, "tinyint" => 11, "bit" => 10, "ntext" => 9, "text" => 8, "image" => 7,
            "timestamp" => 6, "uniqueidentifier" => 5, "nvarchar" => 4, "nchar" => 3, "varchar" => 2, "char" => 1, _ => 0
        };

        public override string ToString()
        {
            switch (Name)
            {
                case "char": case "varchar": case "nchar": case "nvarchar": case "binary": case "varbinary":
                    return Name + "(" + (Len < 0 ? "max" : Len.ToString()) + ")";
                case "decimal": case "numeric":
                    return Name + "(" + Prec + "," + Scale + ")";
                default: return Name;
            }
        }

        static readonly ConcurrentDictionary<string, SqlType> parsed = new ConcurrentDictionary<string, SqlType>();

        // Parses "varchar(10)", "decimal(12,2)", "nvarchar(max)", "int"...
        public static SqlType Parse(string text)
        {
            return parsed.GetOrAdd(text, t =>
            {
                var m = Regex.Match(t.Trim().ToLowerInvariant(), @"^([a-z_0-9]+)\s*(?:\(\s*(max|-?\d+)\s*(?:,\s*(\d+)\s*)?\))?$");
                if (!m.Success) throw new TsqlException(2715, "Column, parameter, or variable #1: Cannot find data type " + t + ".");
                string a = m.Groups[2].Success ? m.Groups[2].Value : null, b = m.Groups[3].Success ? m.Groups[3].Value : null;
                return Make(m.Groups[1].Value, a == null ? (int?)null : a == "max" ? -1 : int.Parse(a), b == null ? (int?)null : int.Parse(b), false);
            });
        }

        // Builds a type from its name and arguments; defaults as SQL Server gives them
        // (varchar alone is varchar(1) in a declaration, varchar(30) in CAST/CONVERT).
        public static SqlType Make(string name, int? a, int? b, bool inCast)
        {
            name = name.ToLowerInvariant();
            switch (name)
            {
                case "character": case "char": case "varchar": case "nchar": case "nvarchar": case "binary": case "varbinary":
                    if (name == "character") name = "char";
                    return new SqlType(name, a ?? (inCast ? 30 : 1));
                case "sysname": return new SqlType("nvarchar", 128);
                case "decimal": case "numeric": case "dec":
                    return new SqlType(name == "dec" ? "decimal" : name, 0, a ?? 18, b ?? 0);
                case "money": return new SqlType(name, 0, 19, 4);
                case "smallmoney": return new SqlType(name, 0, 10, 4);
                case "integer": return new SqlType("int");
                // "double" on its own is accepted here as float, unlike SQL Server, which knows
                // only "double precision" and rejects plain "double".
                case "double": return new SqlType("float");
                case "float": return a != null && a <= 24 ? new SqlType("real") : new SqlType("float");
                case "rowversion": return new SqlType("timestamp");
                case "datetime2": case "time": case "datetimeoffset": return new SqlType(name, 0, 0, a ?? 7);
                case "text": case "ntext": case "image": case "xml": return new SqlType(name, -1);
                case "tinyint": case "smallint": case "int": case "bigint": case "bit": case "real": case "datetime": case "smalldatetime":
                case "date": case "uniqueidentifier": case "timestamp": case "sql_variant":
                    return new SqlType(name);
                default: throw new TsqlException(2715, "Column, parameter, or variable #1: Cannot find data type " + name + ".");
            }
        }

        // Result type of an arithmetic operator on two numeric types (decimal precision and scale as SQL Server derives them).
        public static SqlType Arith(SqlType a, SqlType b, char op)
        {
            if (a.IsNull) return b.IsNull ? Int : b;
            if (b.IsNull) return a;
            var hi = a.Precedence >= b.Precedence ? a : b;
            if (hi.Name is "float" or "real" or "money" or "smallmoney") return hi;
            if (hi.IsInt && a.IsInt && b.IsInt) return hi.Name == "bit" ? Int : hi;
            if (!a.IsNum || !b.IsNum) return hi;
            int p1 = a.DecPrec, s1 = a.DecScale, p2 = b.DecPrec, s2 = b.DecScale, p, s;
            switch (op)
            {
                case '*': p = p1 + p2 + 1; s = s1 + s2; break;
                case '/': s = Math.Max(6, s1 + p2 + 1); p = p1 - s1 + s2 + s; break;
                case '%': s = Math.Max(s1, s2); p = Math.Min(p1 - s1, p2 - s2) + s; break;
                default: s = Math.Max(s1, s2); p = Math.Max(p1 - s1, p2 - s2) + s + 1; break;
            }
            if (p > 38) { int d = p - 38; s = Math.Max(Math.Min(s, 6), s - d); p = 38; }
            return new SqlType("decimal", 0, p, s);
        }

        int DecPrec => Name switch { "tinyint" => 3, "smallint" => 5, "int" => 10, "bigint" => 19, "bit" => 1, _ => Prec };
        int DecScale => IsInt ? 0 : Scale;
    }

    sealed class TsqlException : Exception
    {
        public int Number; public byte Severity, State;
        public TsqlException(int number, string message, byte severity = 16, byte state = 1) : base(message) { Number = number; Severity = severity; State = state; }
    }

    // Value conversions. Values live in SQLite as long, double, string (text, dates as
    // 'yyyy-MM-dd HH:mm:ss.fff', guids) or byte[].
    static class Conv
    {
        public static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        public static readonly Encoding Latin = CodePagesEncodingProvider.Instance.GetEncoding(1252);
        const string DateFmt = "yyyy-MM-dd HH:mm:ss.fff";
        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);

        public static string TypeLabel(SqlType t) => t.IsStr ? t.Name : t.ToString();

        // Converts v (of type src, when known) to type t, as CAST/CONVERT does. Explicit
        // conversions truncate strings; implicit ones (assignment) fail with 8152.
        public static object To(object v, SqlType t, SqlType src = null, int style = -1, bool implicitAssign = false)
        {
            if (v == null || v is DBNull) return null;
            if (src == null || src.IsNull) src = TypeOf(v);
            switch (t.Name)
            {
                case "char": case "varchar": case "nchar": case "nvarchar": case "text": case "ntext": case "xml":
                    {
                        string s = ToText(v, src, style);
                        if (t.Len > 0 && s.Length > t.Len)
                        {
                            if (implicitAssign && s.Substring(t.Len).Trim().Length > 0)
                                throw new TsqlException(8152, "String or binary data would be truncated.");
                            s = s.Substring(0, t.Len);
                        }
                        if (t.Name is "char" or "nchar" && t.Len > 0) s = s.PadRight(t.Len);
                        return s;
                    }
                case "tinyint": case "smallint": case "int": case "bigint":
                    {
                        decimal d;
                        if (v is string s)
                        {
                            string st = s.Trim();
                            // Date text becomes whole days since 1900-01-01 by truncation, so
                            // 2020-01-01 13:00 keeps its day. SQL Server rounds datetime to int,
                            // which gives the next day from noon on.
                            if (src.IsDate) d = Math.Truncate((decimal)(ParseDateOrThrow(s) - Base1900).TotalDays);
                            else if (st.Length == 0) d = 0;
                            else if (long.TryParse(st, NumberStyles.AllowLeadingSign, Inv, out long l)) d = l;
                            else throw new TsqlException(245, "Conversion failed when converting the " + TypeLabel(src) + " value '" + s + "' to data type " + t.Name + ".");
                        }
                        else if (v is byte[]) throw new TsqlException(529, "Explicit conversion from data type varbinary to " + t.Name + " is not allowed.");
                        else d = Math.Truncate(ToDecimal(v));
                        long min = t.Name switch { "tinyint" => 0, "smallint" => short.MinValue, "int" => int.MinValue, _ => long.MinValue };
                        long max = t.Name switch { "tinyint" => 255, "smallint" => short.MaxValue, "int" => int.MaxValue, _ => long.MaxValue };
                        if (d < min || d > max) throw new TsqlException(8115, "Arithmetic overflow error converting expression to data type " + t.Name + ".");
                        return (long)d;
                    }
                case "bit":
                    if (v is string bs)
                    {
                        bs = bs.Trim();
                        if (bs.Equals("true", StringComparison.OrdinalIgnoreCase)) return 1L;
                        if (bs.Equals("false", StringComparison.OrdinalIgnoreCase)) return 0L;
                        if (!decimal.TryParse(bs, NumberStyles.Float, Inv, out decimal bd))
                            throw new TsqlException(245, "Conversion failed when converting the " + TypeLabel(src) + " value '" + bs + "' to data type bit.");
                        return bd != 0 ? 1L : 0L;
                    }
                    return ToDecimal(v) != 0 ? 1L : 0L;
                case "decimal": case "numeric": case "money": case "smallmoney":
                    {
                        decimal d;
                        if (v is string s)
                        {
                            if (!decimal.TryParse(s.Trim(), NumberStyles.Float, Inv, out d))
                            {
                                if (t.Name.EndsWith("money") && decimal.TryParse(s.Trim().TrimStart('$'), NumberStyles.Number, Inv, out d)) { }
                                else throw new TsqlException(8114, "Error converting data type " + TypeLabel(src) + " to " + (t.Name == "decimal" ? "numeric" : t.Name) + ".");
                            }
                        }
                        else d = ToDecimal(v);
                        d = Math.Round(d, t.Scale, MidpointRounding.AwayFromZero);
                        // Overflow is checked only for precision below 29, so decimal(29) to
                        // decimal(38) never overflow in this stub, unlike SQL Server, which checks
                        // every precision up to 38.
                        if (t.Prec > 0 && t.Prec < 29 && Math.Abs(d) >= Pow10(t.Prec - t.Scale))
                            throw new TsqlException(8115, "Arithmetic overflow error converting " + (src.IsNum ? (src.Name is "decimal" or "numeric" ? "numeric" : src.Name) : "expression") + " to data type numeric.");
                        // Decimal, numeric and money results come back as double, so digits beyond
                        // double's precision are lost. SQL Server keeps these values exact.
                        return (double)d;
                    }
                case "float": case "real":
                    if (v is string fs)
                    {
                        if (!double.TryParse(fs.Trim(), NumberStyles.Float, Inv, out double f))
                            throw new TsqlException(8114, "Error converting data type " + TypeLabel(src) + " to float.");
                        return t.Name == "real" ? (double)(float)f : f;
                    }
                    if (v is byte[]) throw new TsqlException(529, "Explicit conversion from data type varbinary to float is not allowed.");
                    return t.Name == "real" ? (double)(float)ToDouble(v) : ToDouble(v);
                case "datetime": case "smalldatetime": case "date": case "datetime2": case "datetimeoffset":
                    {
                        DateTime d;
                        if (v is string s) d = src.IsDate ? ParseDateOrThrow(s) : ParseDateOrThrow(s, style);
                        else if (v is long || v is double) d = Base1900.AddDays(ToDouble(v));
                        else throw new TsqlException(529, "Explicit conversion from data type varbinary to " + t.Name + " is not allowed.");
                        if (t.Name == "date") d = d.Date;
                        if (t.Name == "smalldatetime") d = new DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0).AddMinutes(d.Second >= 30 ? 1 : 0);
                        // Dates are kept to milliseconds only. Datetime2, datetimeoffset and time
                        // lose digits past the third, where SQL Server keeps 100-nanosecond steps.
                        // Datetime is not rounded to its 1/300-second steps as in SQL Server.
                        return d.ToString(DateFmt, Inv);
                    }
                case "time":
                    {
                        if (v is string s) return ParseDateOrThrow(s, style).ToString("HH:mm:ss.fff", Inv);
                        throw new TsqlException(529, "Explicit conversion from data type " + src.Name + " to time is not allowed.");
                    }
                case "uniqueidentifier":
                    {
                        string s = v is byte[] gb && gb.Length == 16 ? new Guid(gb).ToString() : Convert.ToString(v, Inv);
                        if (!System.Guid.TryParse(s.Trim(), out Guid g))
                            throw new TsqlException(8169, "Conversion failed when converting from a character string to uniqueidentifier.");
                        return g.ToString().ToUpperInvariant();
                    }
                case "binary": case "varbinary": case "image": case "timestamp":
                    {
                        byte[] b = v is byte[] bb ? bb : v is string s ? (src.IsUnicode ? Encoding.Unicode.GetBytes(s) : Latin.GetBytes(s))
                            : v is long l ? BigEndian(l, src.Name) : BitConverter.GetBytes(ToDouble(v));
                        if (t.Len > 0 && b.Length > t.Len)
                        {
                            if (implicitAssign) throw new TsqlException(8152, "String or binary data would be truncated.");
                            // A value shorter than binary(n) is returned at its own length here.
                            // SQL Server pads it with zero bytes to n, so 0x01 cast to binary(4)
                            // gives 0x01000000.
                            Array.Resize(ref b, t.Len);
                        }
                        return b;
                    }
                default: return v;
            }
        }

        static byte[] BigEndian(long l, string srcName)
        {
            int n = srcName switch { "tinyint" => 1, "smallint" => 2, "int" => 4, _ => 8 };
            var b = new byte[n];
            for (int i = n - 1; i >= 0; i--) { b[i] = (byte)l; l >>= 8; }
            return b;
        }

        static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n; i++) r *= 10; return r; }

        public static SqlType TypeOf(object v) => v switch
        {
            null => SqlType.Null, long => SqlType.BigInt, int => SqlType.Int, double => SqlType.Float,
            byte[] => SqlType.VarBinary, _ => SqlType.VarChar
        };

        public static decimal ToDecimal(object v)
        {
            switch (v)
            {
                case long l: return l;
                case int i: return i;
                case double d:
                    if (double.IsNaN(d) || double.IsInfinity(d) || Math.Abs(d) > 7.9e28) throw new TsqlException(8115, "Arithmetic overflow error converting float to data type numeric.");
                    return (decimal)d;
                case decimal m: return m;
                case bool b: return b ? 1 : 0;
                case string s:
                    if (decimal.TryParse(s.Trim(), NumberStyles.Float, Inv, out decimal r)) return r;
                    throw new TsqlException(8114, "Error converting data type varchar to numeric.");
                default: throw new TsqlException(8114, "Error converting data type varbinary to numeric.");
            }
        }

        public static double ToDouble(object v) => v is double d ? d : v is long l ? l : (double)ToDecimal(v);

        // Text form of a value, as CONVERT(varchar, value, style) writes it.
        public static string ToText(object v, SqlType src, int style = -1)
        {
            switch (v)
            {
                case string s:
                    if (src.IsDate && DateTime.TryParseExact(s, DateFmt, Inv, DateTimeStyles.None, out DateTime d)) return DateText(d, src, style);
                    if (src.Name == "time" && DateTime.TryParseExact(s, "HH:mm:ss.fff", Inv, DateTimeStyles.None, out DateTime tm)) return tm.ToString(style is 108 or 8 ? "HH:mm:ss" : "HH:mm:ss.fffffff", Inv);
                    return s;
                case long l:
                    if (src.Name is "decimal" or "numeric") return ((decimal)l).ToString("F" + src.Scale, Inv);
                    if (src.Name is "money" or "smallmoney") return ((decimal)l).ToString(style == 1 ? "#,0.00" : "F2", Inv);
                    if (src.Name is "float" or "real") return FloatText(l, style);
                    return l.ToString(Inv);
                case double dbl:
                    if (src.Name is "decimal" or "numeric") return Math.Round((decimal)dbl, src.Scale, MidpointRounding.AwayFromZero).ToString("F" + src.Scale, Inv);
                    if (src.Name is "money" or "smallmoney") return Math.Round((decimal)dbl, 2, MidpointRounding.AwayFromZero).ToString(style == 1 ? "#,0.00" : "F2", Inv);
                    if (src.IsInt) return ((long)dbl).ToString(Inv);
                    return FloatText(dbl, style);
                case byte[] b:
                    return src.IsUnicode ? Encoding.Unicode.GetString(b) : Latin.GetString(b);
                default: return Convert.ToString(v, Inv);
            }
        }

        static string FloatText(double d, int style)
        {
            if (style == 1) return d.ToString("0.0000000e+000", Inv);
            if (style == 2) return d.ToString("0.000000000000000e+000", Inv);
            if (style == 3) return d.ToString("R", Inv);
            // Style 0: at most six significant digits, scientific notation past that.
            if (d == Math.Floor(d) && Math.Abs(d) < 1e6) return d.ToString("0", Inv);
            string g = d.ToString("G6", Inv);
            // Large values come out with a one-digit exponent such as 1.23457e+6, where SQL Server
            // writes three exponent digits, as in 1.23457e+006.
            return g.Contains("E") ? d.ToString("0.#####e+0", Inv) : g;
        }

        static readonly string[] Months = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

        static string DateText(DateTime d, SqlType src, int style)
        {
            string f;
            switch (style)
            {
                case -1:
                    if (src.Name == "date") return d.ToString("yyyy-MM-dd", Inv);
                    if (src.Name == "datetime2") return d.ToString("yyyy-MM-dd HH:mm:ss.fffffff", Inv);
                    goto case 100;
                case 0: case 100:
                    return Months[d.Month - 1] + " " + d.Day.ToString(Inv).PadLeft(2) + " " + d.Year + " " + (d.Hour % 12 == 0 ? 12 : d.Hour % 12).ToString(Inv).PadLeft(2) + ":" + d.ToString("mm", Inv) + (d.Hour < 12 ? "AM" : "PM");
                case 1: f = "MM/dd/yy"; break; case 101: f = "MM/dd/yyyy"; break;
                case 2: f = "yy.MM.dd"; break; case 102: f = "yyyy.MM.dd"; break;
                case 3: f = "dd/MM/yy"; break; case 103: f = "dd/MM/yyyy"; break;
                case 4: f = "dd.MM.yy"; break; case 104: f = "dd.MM.yyyy"; break;
                case 5: f = "dd-MM-yy"; break; case 105: f = "dd-MM-yyyy"; break;
                case 6: f = "dd MMM yy"; break; case 106: f = "dd MMM yyyy"; break;
                case 7: f = "MMM dd, yy"; break; case 107: f = "MMM dd, yyyy"; break;
                case 8: case 108: f = "HH:mm:ss"; break;
                case 10: f = "MM-dd-yy"; break; case 110: f = "MM-dd-yyyy"; break;
                case 11: f = "yy/MM/dd"; break; case 111: f = "yyyy/MM/dd"; break;
                case 12: f = "yyMMdd"; break; case 112: f = "yyyyMMdd"; break;
                case 14: case 114: f = "HH:mm:ss:fff"; break;
                case 20: case 120: f = "yyyy-MM-dd HH:mm:ss"; break;
                case 21: case 121: f = "yyyy-MM-dd HH:mm:ss.fff"; break;
                case 126: f = "yyyy-MM-ddTHH:mm:ss.fff"; break;
                default: throw new TsqlException(281, style + " is not a valid style number when converting from datetime to a character string.");
            }
            return d.ToString(f, Inv);
        }

        /// <summary>
        /// Defaults to dmy, unlike SQL Server under us_english, which defaults to mdy. As a result,
        /// '01/02/2020' reads as 1 February here.
        /// </summary>
        public static string DateFormat = "dmy";

        public static DateTime ParseDateOrThrow(string s, int style = -1)
        {
            var d = ParseDate(s, style);
            if (d == null) throw new TsqlException(241, "Conversion failed when converting date and/or time from character string.");
            return d.Value;
        }

        static readonly Regex IsoRx = new Regex(@"^(\d{4})-(\d{1,2})-(\d{1,2})(?:[T ](.*))?$"),
            CompactRx = new Regex(@"^(\d{4})(\d{2})(\d{2})(?: +(.*))?$"),
            SepRx = new Regex(@"^(\d{1,4})([/.-])(\d{1,2})\2(\d{1,4})(?: +(.*))?$"),
            TimeRx = new Regex(@"^(\d{1,2}):(\d{1,2})(?::(\d{1,2})(?:[.:](\d{1,7}))?)?\s*([AP]M)?$", RegexOptions.IgnoreCase),
            MonRx = new Regex(@"^([A-Za-z]{3})[a-z]*\s+(\d{1,2}),?\s+(\d{4})(?:\s+(.*))?$");

        // Reads a date and/or time from text in the forms SQL Server takes.
        public static DateTime? ParseDate(string s, int style = -1)
        {
            s = s.Trim();
            if (s.Length == 0) return Base1900;
            int y, m, d; string rest;
            Match x;
            // yyyy-mm-dd is always read as year, month, day here. SQL Server reads this form as
            // year, day, month for datetime when DATEFORMAT is dmy.
            if ((x = IsoRx.Match(s)).Success) { y = int.Parse(x.Groups[1].Value); m = int.Parse(x.Groups[2].Value); d = int.Parse(x.Groups[3].Value); rest = x.Groups[4].Value; }
            else if ((x = CompactRx.Match(s)).Success) { y = int.Parse(x.Groups[1].Value); m = int.Parse(x.Groups[2].Value); d = int.Parse(x.Groups[3].Value); rest = x.Groups[4].Value; }
            else if ((x = SepRx.Match(s)).Success)
            {
                int a = int.Parse(x.Groups[1].Value), b = int.Parse(x.Groups[3].Value), c = int.Parse(x.Groups[4].Value);
                rest = x.Groups[5].Value;
                string order = style switch { 101 or 1 or 110 or 10 => "mdy", 103 or 3 or 104 or 4 or 105 or 5 => "dmy", 102 or 2 or 111 or 11 or 120 or 121 => "ymd", _ => DateFormat };
                if (x.Groups[1].Value.Length == 4) { y = a; m = b; d = c; }
                else if (order == "mdy") { m = a; d = b; y = c; }
                else if (order == "ymd") { y = a; m = b; d = c; }
                else { d = a; m = b; y = c; }
                if (y < 100) y += y < 50 ? 2000 : 1900;
            }
            else if ((x = MonRx.Match(s)).Success)
            {
                m = Array.FindIndex(Months, mo => mo.Equals(x.Groups[1].Value, StringComparison.OrdinalIgnoreCase)) + 1;
                if (m == 0) return null;
                d = int.Parse(x.Groups[2].Value); y = int.Parse(x.Groups[3].Value); rest = x.Groups[4].Value;
            }
            else if (TimeRx.IsMatch(s)) { y = 1900; m = 1; d = 1; rest = s; }
            else return null;
            if (y < 1 || y > 9999 || m < 1 || m > 12 || d < 1 || d > DateTime.DaysInMonth(y, m)) return null;
            var date = new DateTime(y, m, d);
            rest = (rest ?? "").Trim().TrimEnd('Z');
            if (rest.Length == 0) return date;
            var t = TimeRx.Match(rest);
            if (!t.Success) return null;
            int h = int.Parse(t.Groups[1].Value), mi = int.Parse(t.Groups[2].Value), sec = t.Groups[3].Success ? int.Parse(t.Groups[3].Value) : 0;
            double frac = t.Groups[4].Success ? double.Parse("0." + t.Groups[4].Value, Inv) : 0;
            if (t.Groups[5].Success) { if (h > 12) return null; h = h % 12 + (t.Groups[5].Value.ToUpperInvariant() == "PM" ? 12 : 0); }
            if (h > 23 || mi > 59 || sec > 59) return null;
            return date.AddHours(h).AddMinutes(mi).AddSeconds(sec).AddMilliseconds(Math.Round(frac * 1000));
        }

        public static string DateText(DateTime d) => d.ToString(DateFmt, Inv);
        public static DateTime ReadDate(object v) => v is string s ? ParseDateOrThrow(s) : Base1900.AddDays(ToDouble(v));
    }
}
