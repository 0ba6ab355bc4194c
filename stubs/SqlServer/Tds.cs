// Stand-in for Microsoft SQL Server, for this project's tests and runs.
// The TDS protocol as the program's SqlClient speaks it: PRELOGIN without encryption, LOGIN7,
// SMUX sessions (MultipleActiveResultSets), SQL batches, RPC (sp_executesql with typed
// parameters), transaction manager requests, attention, and the result tokens.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn
{
    // Builds the token stream of one response.
    sealed class TokenWriter
    {
        public const int DoneToken = 0xFD, DoneProc = 0xFE, DoneInProc = 0xFF;
        public const int DoneMore = 1, DoneError = 2, DoneCount = 0x10, DoneAttn = 0x20;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };   // SQL_Latin1_General_CP1_CI_AS
        MemoryStream ms = new MemoryStream();

        public byte[] ToArray() => ms.ToArray();
        void U8(int v) => ms.WriteByte((byte)v);
        void U16(int v) { U8(v); U8(v >> 8); }
        void U32(long v) { U16((int)(v & 0xFFFF)); U16((int)(v >> 16)); }
        void U64(long v) { U32(v & 0xFFFFFFFF); U32(v >> 32); }
        void Bytes(byte[] b) => ms.Write(b, 0, b.Length);
        void BVarchar(string s) { U8(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        void UsVarchar(string s) { U16(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

        public void Done(int status, int curCmd, long count, int token, bool more)
        {
            U8(token); U16(status | (more ? DoneMore : 0)); U16(curCmd); U64(count);
        }

        public void Error(int number, string msg, byte severity, byte state) => Message(0xAA, number, msg, severity, state);
        public void Info(int number, string msg, byte severity) => Message(0xAB, number, msg, severity, 1);

        void Message(int token, int number, string msg, byte severity, byte state)
        {
            if (msg.Length > 4000) msg = msg.Substring(0, 4000);
            U8(token);
            U16(4 + 1 + 1 + 2 + msg.Length * 2 + 1 + "MSSQLSERVER".Length * 2 + 1 + 4);
            // The server name is always "MSSQLSERVER", the procedure name is empty and the line
            // number is always 1, whereas SQL Server reports its instance name, the procedure and
            // the line of the failing statement.
            U32(number); U8(state); U8(severity); UsVarchar(msg); BVarchar("MSSQLSERVER"); BVarchar(""); U32(1);
        }

        void Env(int type, Action body)
        {
            var outer = ms; ms = new MemoryStream();
            body();
            var b = ms.ToArray(); ms = outer;
            U8(0xE3); U16(b.Length + 1); U8(type); Bytes(b);
        }

        public void EnvDatabase(string db, string old = "master") => Env(1, () => { BVarchar(db); BVarchar(old); });
        public void EnvLanguage(string lang) => Env(2, () => { BVarchar(lang); BVarchar(""); });
        public void EnvPacketSize(int size) => Env(4, () => { BVarchar(size.ToString()); BVarchar("4096"); });
        /// <summary>
        /// Every connection and every string column reports this one collation, whereas SQL Server
        /// reports the collation of the database or the column.
        /// </summary>
        public void EnvCollation() => Env(7, () => { U8(5); Bytes(Collation); U8(0); });
        public void EnvReset() => Env(18, () => { U8(0); U8(0); });

        public void EnvTran(int type, long id) => Env(type, () =>
        {
            if (type == 8) { U8(8); U64(id); U8(0); }
            else { U8(0); U8(8); U64(id); }
        });

        public void LoginAck()
        {
            const string prog = "Microsoft SQL Server";
            // This always acknowledges TDS 7.4 and version 15.0.2000, whereas SQL Server
            // acknowledges the TDS version it agrees on with the client and its own build.
            U8(0xAD); U16(1 + 4 + 1 + prog.Length * 2 + 4);
            U8(1); U8(0x74); U8(0); U8(0); U8(4);
            BVarchar(prog); U8(15); U8(0); U8(0x07); U8(0xD0);
        }

        /// <summary>
        /// This acknowledges none of the features the client asked for and writes only the
        /// terminator, whereas SQL Server acknowledges each requested feature it supports.
        /// </summary>
        public void FeatureExtAck() { U8(0xAE); U8(0xFF); }

        public void ReturnStatus(int v) { U8(0x79); U32(v); }

        // A result set: column metadata and rows, each value encoded for the column's type.
        public void Result(List<OutCol> cols, List<object[]> rows)
        {
            var types = cols.Select((c, i) => Final(c.Type, rows.Select(r => r[i]))).ToList();
            var outer = ms; ms = new MemoryStream();
            try
            {
                U8(0x81); U16(cols.Count);
                for (int i = 0; i < cols.Count; i++)
                {
                    // Every column is flagged nullable with user type 0, whereas SQL Server
                    // reports each column's real nullability and user type.
                    U32(0); U16(0x0001 | 0x0008);   // nullable, updatable-unknown
                    TypeInfo(types[i]);
                    BVarchar(cols[i].Name.Length > 128 ? cols[i].Name.Substring(0, 128) : cols[i].Name);
                }
                foreach (var r in rows)
                {
                    U8(0xD1);
                    for (int i = 0; i < cols.Count; i++) Value(r[i], types[i]);
                }
                var b = ms.ToArray();
                ms = outer;
                Bytes(b);
            }
            finally { ms = outer; }
        }

        // The type a column goes out as: expressions of unknown type take it from their values,
        // and strings longer than their declared length widen it.
        static SqlType Final(SqlType t, IEnumerable<object> values)
        {
            var vals = values.Where(v => v != null).ToList();
            // Columns of sql_variant go out as a type inferred from their values, and columns with
            // no values go out as int, whereas SQL Server sends sql_variant metadata.
            if (t.IsNull || t.Name == "sql_variant")
            {
                if (vals.Count == 0) return SqlType.Int;
                if (vals.All(v => v is long)) return vals.All(v => (long)v >= int.MinValue && (long)v <= int.MaxValue) ? SqlType.Int : SqlType.BigInt;
                if (vals.All(v => v is long || v is double)) return SqlType.Float;
                if (vals.All(v => v is byte[])) return SqlType.VarBinary;
                t = SqlType.NVarChar;
            }
            // Text, xml, ntext, image and timestamp columns go out as max-length varchar, nvarchar
            // or varbinary, whereas SQL Server sends its own text, ntext, image and xml types and
            // sends timestamp as binary(8).
            if (t.Name is "text" or "xml") return new SqlType("varchar", -1);
            if (t.Name == "ntext") return new SqlType("nvarchar", -1);
            if (t.Name is "timestamp" or "image") return new SqlType("varbinary", -1);
            if ((t.IsStr || t.IsBin) && t.Len > 0)
            {
                int max = vals.Count == 0 ? 0 : vals.Max(v => v is string s ? s.Length : v is byte[] b ? b.Length : 40);
                int limit = t.IsUnicode ? 4000 : 8000;
                if (max > t.Len || t.Len > limit) return new SqlType(t.Name is "char" ? "varchar" : t.Name is "nchar" ? "nvarchar" : t.Name is "binary" ? "varbinary" : t.Name, max > limit ? -1 : Math.Min(limit, Math.Max(Math.Max(max, t.Len), 1)));
            }
            if (t.Name is "decimal" or "numeric")
            {
                int p = Math.Max(1, Math.Min(38, t.Prec)), s = Math.Min(t.Scale, p);
                if (p != t.Prec || s != t.Scale) return new SqlType(t.Name, 0, p, s);
            }
            return t;
        }

        static int DecLen(int p) => p <= 9 ? 5 : p <= 19 ? 9 : p <= 28 ? 13 : 17;

        void TypeInfo(SqlType t)
        {
            switch (t.Name)
            {
                case "tinyint": U8(0x26); U8(1); break;
                case "smallint": U8(0x26); U8(2); break;
                case "int": U8(0x26); U8(4); break;
                case "bigint": U8(0x26); U8(8); break;
                case "bit": U8(0x68); U8(1); break;
                case "decimal": case "numeric": U8(t.Name == "decimal" ? 0x6A : 0x6C); U8(DecLen(t.Prec)); U8(t.Prec); U8(t.Scale); break;
                case "money": U8(0x6E); U8(8); break;
                case "smallmoney": U8(0x6E); U8(4); break;
                case "float": U8(0x6D); U8(8); break;
                case "real": U8(0x6D); U8(4); break;
                case "datetime": U8(0x6F); U8(8); break;
                case "smalldatetime": U8(0x6F); U8(4); break;
                case "date": U8(0x28); break;
                // Time, datetime2 and datetimeoffset columns always go out with scale 7, whereas
                // SQL Server uses the scale the column was declared with.
                case "time": U8(0x29); U8(7); break;
                case "datetime2": U8(0x2A); U8(7); break;
                case "datetimeoffset": U8(0x2B); U8(7); break;
                case "uniqueidentifier": U8(0x24); U8(16); break;
                case "char": U8(0xAF); U16(t.Len); Bytes(Collation); break;
                case "varchar": U8(0xA7); U16(t.Len < 0 ? 0xFFFF : t.Len); Bytes(Collation); break;
                case "nchar": U8(0xEF); U16(t.Len * 2); Bytes(Collation); break;
                case "nvarchar": U8(0xE7); U16(t.Len < 0 ? 0xFFFF : t.Len * 2); Bytes(Collation); break;
                case "binary": U8(0xAD); U16(t.Len); break;
                case "varbinary": U8(0xA5); U16(t.Len < 0 ? 0xFFFF : t.Len); break;
                default: throw new TsqlException(40517, "Keyword or statement option '" + t.Name + "' is not supported in this version of SQL Server.");
            }
        }

        static readonly DateTime Base1900 = new DateTime(1900, 1, 1);

        void Value(object v, SqlType t)
        {
            bool isNull = v == null;
            switch (t.Name)
            {
                case "tinyint": case "smallint": case "int": case "bigint":
                    {
                        int n = t.Name switch { "tinyint" => 1, "smallint" => 2, "int" => 4, _ => 8 };
                        if (isNull) { U8(0); return; }
                        long l = (long)Conv.To(v, t);
                        U8(n); for (int i = 0; i < n; i++) U8((int)(l >> (8 * i)));
                        return;
                    }
                case "bit": if (isNull) U8(0); else { U8(1); U8((long)Conv.To(v, t) != 0 ? 1 : 0); } return;
                case "decimal": case "numeric":
                    {
                        if (isNull) { U8(0); return; }
                        decimal d = v is string s ? Conv.ToDecimal((double)Conv.To(s, t)) : Conv.ToDecimal(v);
                        d = Math.Round(d, t.Scale, MidpointRounding.AwayFromZero);
                        var big = BigInteger.Abs(new BigInteger(d * Pow10(t.Scale)));
                        if (big.ToString().Length > t.Prec) throw new TsqlException(8115, "Arithmetic overflow error converting numeric to data type numeric.");
                        int len = DecLen(t.Prec);
                        U8(len); U8(d < 0 ? 0 : 1);
                        var b = big.ToByteArray();
                        for (int i = 0; i < len - 1; i++) U8(i < b.Length ? b[i] : 0);
                        return;
                    }
                case "money": case "smallmoney":
                    {
                        if (isNull) { U8(0); return; }
                        long m = (long)Math.Round(Conv.ToDecimal(v is string s ? Conv.To(s, t) : v) * 10000m, MidpointRounding.AwayFromZero);
                        if (t.Name == "money") { U8(8); U32((m >> 32) & 0xFFFFFFFF); U32(m & 0xFFFFFFFF); }
                        else { U8(4); U32(m & 0xFFFFFFFF); }
                        return;
                    }
                case "float": case "real":
                    {
                        if (isNull) { U8(0); return; }
                        double d = v is string s ? (double)Conv.To(s, t) : Conv.ToDouble(v);
                        if (t.Name == "real") { U8(4); Bytes(BitConverter.GetBytes((float)d)); }
                        else { U8(8); Bytes(BitConverter.GetBytes(d)); }
                        return;
                    }
                case "datetime": case "smalldatetime": case "date": case "time": case "datetime2": case "datetimeoffset":
                    {
                        if (isNull) { U8(0); return; }
                        DateTime d = t.Name == "time" && v is string ts && ts.Length <= 16 ? DateTime.ParseExact("1900-01-01 " + ts, "yyyy-MM-dd HH:mm:ss.fff", Conv.Inv) : Conv.ReadDate(v);
                        long timeTicks = (d - d.Date).Ticks;   // 100 ns units, scale 7
                        switch (t.Name)
                        {
                            case "datetime":
                                U8(8); U32((int)(d.Date - Base1900).TotalDays); U32((long)Math.Round((d - d.Date).TotalMilliseconds * 0.3)); return;
                            case "smalldatetime":
                                U8(4); U16((int)(d.Date - Base1900).TotalDays); U16((int)(d - d.Date).TotalMinutes); return;
                            case "date": U8(3); Days(d); return;
                            case "time": U8(5); Time(timeTicks); return;
                            case "datetime2": U8(8); Time(timeTicks); Days(d); return;
                            // The time zone offset is always written as zero, whereas SQL Server
                            // sends the offset stored with the value.
                            default: U8(10); Time(timeTicks); Days(d); U16(0); return;
                        }
                    }
                case "uniqueidentifier":
                    if (isNull) { U8(0); return; }
                    U8(16); Bytes(Guid.Parse((string)Conv.To(v, t)).ToByteArray());
                    return;
                case "char": case "varchar": case "nchar": case "nvarchar":
                    {
                        byte[] b = null;
                        if (!isNull)
                        {
                            string s = v is string x ? x : Conv.ToText(v, Conv.TypeOf(v));
                            if (t.Name is "char" or "nchar" && s.Length < t.Len) s = s.PadRight(t.Len);
                            b = t.IsUnicode ? Encoding.Unicode.GetBytes(s) : Conv.Latin.GetBytes(s);
                        }
                        Var(b, t.Len < 0);
                        return;
                    }
                case "binary": case "varbinary":
                    Var(isNull ? null : v is byte[] bb ? bb : (byte[])Conv.To(v, t), t.Len < 0);
                    return;
            }
        }

        void Var(byte[] b, bool plp)
        {
            if (!plp) { if (b == null) U16(0xFFFF); else { U16(b.Length); Bytes(b); } return; }
            if (b == null) { U64(-1); return; }
            U64(b.Length);
            if (b.Length > 0) { U32(b.Length); Bytes(b); }
            U32(0);
        }

        void Days(DateTime d) { int n = (int)(d.Date - DateTime.MinValue).TotalDays; U8(n); U8(n >> 8); U8(n >> 16); }
        void Time(long ticks) { for (int i = 0; i < 5; i++) U8((int)(ticks >> (8 * i))); }

        static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n; i++) r *= 10; return r; }
    }

    // One client connection: TDS packets, optionally inside SMUX sessions.
    sealed class TdsConnection
    {
        readonly TcpClient client;
        readonly NetworkStream net;
        readonly Session session = new Session();
        int packetSize = 4096;
        bool smux;
        readonly Dictionary<int, (MemoryStream buf, uint recv, uint sent, int type, bool reset)> sessions = new Dictionary<int, (MemoryStream, uint, uint, int, bool)>();
        readonly object sendLock = new object();

        // KILL resets the connection, as the client pool then finds it dead.
        public TdsConnection(TcpClient c) { client = c; net = c.GetStream(); session.Kill = () => { client.LingerState = new LingerOption(true, 0); client.Close(); }; }

        public void Run()
        {
            try
            {
                using (client)
                using (session)
                    while (true)
                    {
                        if (smux) { if (!ReadSmux()) return; }
                        else
                        {
                            var (type, status, payload) = ReadMessage();
                            if (payload == null) return;
                            Handle(-1, type, status, payload);
                            if (type == 0x10 && !smux)
                            {
                                int first = net.ReadByte();
                                if (first < 0) return;
                                smux = first == 0x53;
                                pushback = (byte)first;
                            }
                        }
                    }
            }
            catch (IOException) { }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
            catch (Exception ex) { Console.Error.WriteLine(ex); }
        }

        byte? pushback;

        void ReadExact(byte[] b, int off, int n)
        {
            if (pushback != null && n > 0) { b[off++] = pushback.Value; pushback = null; n--; }
            while (n > 0)
            {
                int r = net.Read(b, off, n);
                if (r <= 0) throw new IOException("closed");
                off += r; n -= r;
            }
        }

        (int, int, byte[]) ReadMessage()
        {
            var ms = new MemoryStream();
            int type = 0, status;
            var h = new byte[8];
            do
            {
                try { ReadExact(h, 0, 8); } catch (IOException) { return (0, 0, null); }
                type = h[0]; status = h[1];
                int len = (h[2] << 8) | h[3];
                var b = new byte[len - 8];
                ReadExact(b, 0, b.Length);
                ms.Write(b, 0, b.Length);
            } while ((status & 1) == 0);
            return (type, h[1], ms.ToArray());
        }

        bool ReadSmux()
        {
            var h = new byte[16];
            try { ReadExact(h, 0, 16); } catch (IOException) { return false; }
            int flags = h[1], sid = h[2] | (h[3] << 8);
            int len = BitConverter.ToInt32(h, 4);
            var body = new byte[len - 16];
            ReadExact(body, 0, body.Length);
            if ((flags & 0x01) != 0) { sessions[sid] = (new MemoryStream(), 0, 0, 0, false); return true; }   // SYN
            if ((flags & 0x04) != 0) { sessions.Remove(sid); return true; }                                     // FIN
            if ((flags & 0x08) == 0) return true;                                                              // ACK
            if (!sessions.TryGetValue(sid, out var st)) st = (new MemoryStream(), 0, 0, 0, false);
            st.recv++;
            // A TDS packet inside: gather the message until its last packet.
            int type = body[0], status = body[1];
            st.buf.Write(body, 8, body.Length - 8);
            st.type = type; st.reset |= (status & 0x08) != 0;
            sessions[sid] = st;
            if ((status & 1) == 0) { SendSmux(sid, 0x02, null); return true; }
            var payload = st.buf.ToArray();
            bool reset = st.reset;
            st.buf = new MemoryStream(); st.reset = false;
            sessions[sid] = st;
            Handle(sid, type, reset ? 0x08 : 0, payload);
            return true;
        }

        void SendSmux(int sid, int flags, byte[] tds)
        {
            var st = sessions[sid];
            var h = new byte[16];
            int len = 16 + (tds?.Length ?? 0);
            h[0] = 0x53; h[1] = (byte)flags; h[2] = (byte)sid; h[3] = (byte)(sid >> 8);
            BitConverter.GetBytes(len).CopyTo(h, 4);
            BitConverter.GetBytes(flags == 0x08 ? st.sent++ : st.sent == 0 ? 0 : st.sent - 1).CopyTo(h, 8);
            BitConverter.GetBytes(st.recv + 4).CopyTo(h, 12);
            sessions[sid] = st;
            lock (sendLock)
            {
                net.Write(h, 0, 16);
                if (tds != null) net.Write(tds, 0, tds.Length);
            }
        }

        void Send(int sid, byte[] payload)
        {
            int max = packetSize - 8, id = 1;
            for (int off = 0; off < payload.Length || off == 0; off += max)
            {
                int n = Math.Min(max, payload.Length - off);
                var p = new byte[n + 8];
                p[0] = 4; p[1] = (byte)(off + n >= payload.Length ? 1 : 0);
                p[2] = (byte)((n + 8) >> 8); p[3] = (byte)(n + 8); p[6] = (byte)id++;
                Array.Copy(payload, off, p, 8, n);
                if (sid >= 0) SendSmux(sid, 0x08, p);
                else lock (sendLock) net.Write(p, 0, p.Length);
                if (payload.Length == 0) break;
            }
        }

        void Handle(int sid, int type, int status, byte[] p)
        {
            var w = new TokenWriter();
            if ((status & 0x08) != 0) { session.Reset(); w.EnvReset(); }
            if (type == 0x12) { Send(sid, PreLogin(p)); return; }
            try
            {
                switch (type)
                {
                    case 0x10: Login(p, w); break;
                    case 0x01:
                        {
                            int skip = BitConverter.ToInt32(p, 0);
                            session.Batch(Encoding.Unicode.GetString(p, skip, p.Length - skip), null, w, false);
                            break;
                        }
                    case 0x03: Rpc(p, w); break;
                    case 0x0E: Transaction(p, w); break;
                    // An attention request is answered only with a DONE carrying the attention
                    // flag, because each request has already run to completion before the next
                    // message is read, so no work is ever cancelled.
                    case 0x06: w.Done(TokenWriter.DoneAttn, 0, 0, TokenWriter.DoneToken, false); break;
                    default: throw new TsqlException(40517, "Unsupported TDS request type " + type + ".");
                }
            }
            catch (TsqlException ex)
            {
                w.Error(ex.Number, ex.Message, ex.Severity, ex.State);
                w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken, false);
            }
            catch (Exception ex) when (!(ex is IOException))
            {
                Console.Error.WriteLine(ex);
                w.Error(50000, "The SQL Server stand-in could not run this request: " + ex.Message, 16, 1);
                w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken, false);
            }
            Send(sid, w.ToArray());
        }

        static byte[] PreLogin(byte[] req)
        {
            bool mars = false;
            for (int i = 0; i < req.Length && req[i] != 0xFF; i += 5)
                if (req[i] == 4) { int off = (req[i + 1] << 8) | req[i + 2]; mars = req[off] != 0; }
            var opts = new List<(int token, byte[] data)>
            {
                (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { (byte)(mars ? 1 : 0) })
            };
            var ms = new MemoryStream();
            int offset = opts.Count * 5 + 1;
            foreach (var (t, d) in opts)
            {
                ms.WriteByte((byte)t); ms.WriteByte((byte)(offset >> 8)); ms.WriteByte((byte)offset);
                ms.WriteByte((byte)(d.Length >> 8)); ms.WriteByte((byte)d.Length);
                offset += d.Length;
            }
            ms.WriteByte(0xFF);
            foreach (var (_, d) in opts) ms.Write(d, 0, d.Length);
            return ms.ToArray();
        }

        static string Str(byte[] p, int at)
        {
            int off = BitConverter.ToUInt16(p, at), len = BitConverter.ToUInt16(p, at + 2);
            return len == 0 ? "" : Encoding.Unicode.GetString(p, off, len * 2);
        }

        // LOGIN7's password: each byte XORed with 0xA5 and its halves swapped back.
        static string Password(byte[] p)
        {
            int off = BitConverter.ToUInt16(p, 44), len = BitConverter.ToUInt16(p, 46) * 2;
            var b = new byte[len];
            for (int i = 0; i < len; i++) { int x = p[off + i] ^ 0xA5; b[i] = (byte)((x << 4 | x >> 4) & 0xFF); }
            return Encoding.Unicode.GetString(b);
        }

        void Login(byte[] p, TokenWriter w)
        {
            int size = BitConverter.ToInt32(p, 8);
            session.Host = Str(p, 36); session.App = Str(p, 48);
            string db = Str(p, 68);
            try { session.SignIn(Str(p, 40), Password(p), db); }
            catch (TsqlException ex)
            {
                w.Error(ex.Number, ex.Message, ex.Severity, ex.State);
                w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken, false);
                return;
            }
            catch (Exception ex)
            {
                w.Error(4060, "Cannot open database \"" + db + "\" requested by the login. The login failed. " + ex.Message, 11, 1);
                w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken, false);
                return;
            }
            session.LoginDb = session.DbName;
            packetSize = size >= 512 && size <= 32767 ? size : 4096;
            w.EnvDatabase(session.DbName);
            w.Info(5701, "Changed database context to '" + session.DbName + "'.", 0);
            w.EnvCollation();
            w.EnvLanguage("us_english");
            w.LoginAck();
            if ((p[27] & 0x10) != 0) w.FeatureExtAck();
            w.EnvPacketSize(packetSize);
            w.Done(0, 0, 0, TokenWriter.DoneToken, false);
        }

        void Transaction(byte[] p, TokenWriter w)
        {
            int pos = BitConverter.ToInt32(p, 0);
            int req = BitConverter.ToUInt16(p, pos);
            switch (req)
            {
                case 5: session.BeginTran(w); break;
                case 7: session.EndTran(true, w); break;
                case 8: session.EndTran(false, w); break;
                // Only begin, commit and rollback are handled, whereas SQL Server also serves
                // other transaction manager requests, such as saving a transaction or enlisting in
                // a distributed one.
                default:
                    w.Error(40517, "Keyword or statement option 'transaction request " + req + "' is not supported in this version of SQL Server.", 16, 1);
                    w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneToken, false);
                    break;
            }
        }

        void Rpc(byte[] p, TokenWriter w)
        {
            int pos = BitConverter.ToInt32(p, 0);
            while (pos < p.Length)
            {
                string proc; int nameLen = BitConverter.ToUInt16(p, pos); pos += 2;
                // Only sp_executesql runs, whether named or given as procedure id 10; every other
                // procedure id and every named stored procedure ends in error 2812, whereas SQL
                // Server runs them.
                if (nameLen == 0xFFFF) { int idn = BitConverter.ToUInt16(p, pos); pos += 2; proc = idn == 10 ? "sp_executesql" : "#" + idn; }
                else { proc = Encoding.Unicode.GetString(p, pos, nameLen * 2); pos += nameLen * 2; }
                pos += 2;   // option flags
                var ps = new List<Param>();
                while (pos < p.Length && p[pos] != 0x80 && p[pos] != 0xFF && p[pos] != 0xFE)
                {
                    int n = p[pos++];
                    string name = Encoding.Unicode.GetString(p, pos, n * 2); pos += n * 2;
                    int flags = p[pos++];
                    var (t, v) = ReadParam(p, ref pos);
                    // SQL Server compares names without their trailing blanks, so "@P " binds @P.
                    ps.Add(new Param { Name = name.TrimEnd(), Type = t, Value = v, Output = (flags & 1) != 0, Default = (flags & 2) != 0 });
                }
                if (pos < p.Length) pos++;
                var missing = ps.Skip(2).FirstOrDefault(x => x.Default);
                if (missing != null)
                {
                    string text = "(" + Conv.ToText(ps[1].Value, ps[1].Type) + ")" + Conv.ToText(ps[0].Value, ps[0].Type);
                    w.Error(8178, "The parameterized query '" + (text.Length > 100 ? text.Substring(0, 100) : text) + "' expects the parameter '" + missing.Name + "', which was not supplied.", 16, 1);
                    w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneProc, false);
                }
                else if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) && ps.Count > 0)
                    session.Batch(Conv.ToText(ps[0].Value, ps[0].Type) ?? "", ps.Skip(2).ToList(), w, true);
                else
                {
                    w.Error(2812, "Could not find stored procedure '" + proc + "'.", 16, 62);
                    w.Done(TokenWriter.DoneError, 0, 0, TokenWriter.DoneProc, false);
                }
            }
        }

        static (SqlType, object) ReadParam(byte[] p, ref int pos)
        {
            int type = p[pos++];
            switch (type)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x24:
                    {
                        int max = p[pos++], len = p[pos++];
                        var b = p.Skip(pos).Take(len).ToArray(); pos += len;
                        switch (type)
                        {
                            case 0x26:
                                {
                                    var t = max switch { 1 => new SqlType("tinyint"), 2 => new SqlType("smallint"), 4 => SqlType.Int, _ => SqlType.BigInt };
                                    if (len == 0) return (t, null);
                                    long l = len switch { 1 => b[0], 2 => BitConverter.ToInt16(b, 0), 4 => BitConverter.ToInt32(b, 0), _ => BitConverter.ToInt64(b, 0) };
                                    return (t, l);
                                }
                            case 0x68: return (SqlType.Bit, len == 0 ? null : (object)(long)(b[0] != 0 ? 1 : 0));
                            case 0x6D: return (max == 4 ? new SqlType("real") : SqlType.Float, len == 0 ? null : (object)(len == 4 ? BitConverter.ToSingle(b, 0) : BitConverter.ToDouble(b, 0)));
                            case 0x6E:
                                {
                                    var t = max == 4 ? new SqlType("smallmoney", 0, 10, 4) : new SqlType("money", 0, 19, 4);
                                    if (len == 0) return (t, null);
                                    long m = len == 4 ? BitConverter.ToInt32(b, 0) : ((long)BitConverter.ToInt32(b, 0) << 32) | BitConverter.ToUInt32(b, 4);
                                    // Money parameters are passed on as double here, whereas SQL
                                    // Server keeps them as exact values.
                                    return (t, (double)(m / 10000m));
                                }
                            case 0x6F:
                                {
                                    var t = max == 4 ? new SqlType("smalldatetime") : SqlType.DateTime;
                                    if (len == 0) return (t, null);
                                    DateTime d = len == 4 ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                                        : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3));
                                    return (t, Conv.DateText(d));
                                }
                            default: return (SqlType.Guid, len == 0 ? null : new Guid(b).ToString().ToUpperInvariant());
                        }
                    }
                case 0x6A: case 0x6C:
                    {
                        pos++; int prec = p[pos++], scale = p[pos++], len = p[pos++];
                        var t = new SqlType(type == 0x6A ? "decimal" : "numeric", 0, prec, scale);
                        if (len == 0) return (t, null);
                        bool pos1 = p[pos] == 1;
                        var mag = new BigInteger(p.Skip(pos + 1).Take(len - 1).Concat(new byte[] { 0 }).ToArray());
                        pos += len;
                        decimal d = (decimal)mag / Pow10(scale);
                        // Decimal and numeric parameters are passed on as double here, whereas SQL
                        // Server keeps their exact precision and scale.
                        return (t, (double)(pos1 ? d : -d));
                    }
                case 0x28:
                    {
                        int len = p[pos++];
                        if (len == 0) return (new SqlType("date"), null);
                        int days = p[pos] | (p[pos + 1] << 8) | (p[pos + 2] << 16); pos += 3;
                        return (new SqlType("date"), Conv.DateText(DateTime.MinValue.AddDays(days)));
                    }
                case 0x29: case 0x2A: case 0x2B:
                    {
                        int scale = p[pos++], len = p[pos++];
                        var t = new SqlType(type == 0x29 ? "time" : type == 0x2A ? "datetime2" : "datetimeoffset", 0, 0, scale);
                        if (len == 0) return (t, null);
                        int tl = scale <= 2 ? 3 : scale <= 4 ? 4 : 5;
                        long ticks = 0;
                        for (int i = tl - 1; i >= 0; i--) ticks = (ticks << 8) | p[pos + i];
                        for (int i = scale; i < 7; i++) ticks *= 10;
                        DateTime d = new DateTime(1900, 1, 1);
                        if (type != 0x29) { int days = p[pos + tl] | (p[pos + tl + 1] << 8) | (p[pos + tl + 2] << 16); d = DateTime.MinValue.AddDays(days); }
                        pos += len;
                        d = d.AddTicks(ticks);
                        return (t, type == 0x29 ? d.ToString("HH:mm:ss.fff", Conv.Inv) : Conv.DateText(d));
                    }
                case 0xA7: case 0xAF: case 0xE7: case 0xEF: case 0xA5: case 0xAD:
                    {
                        int max = BitConverter.ToUInt16(p, pos); pos += 2;
                        bool text = type != 0xA5 && type != 0xAD, unicode = type == 0xE7 || type == 0xEF;
                        if (text) pos += 5;
                        string name = type switch { 0xA7 => "varchar", 0xAF => "char", 0xE7 => "nvarchar", 0xEF => "nchar", 0xA5 => "varbinary", _ => "binary" };
                        var t = new SqlType(name, max == 0xFFFF ? -1 : unicode ? max / 2 : max);
                        byte[] b;
                        if (max == 0xFFFF)
                        {
                            long total = BitConverter.ToInt64(p, pos); pos += 8;
                            if (total == -1) return (t, null);
                            var ms = new MemoryStream();
                            while (true)
                            {
                                int chunk = BitConverter.ToInt32(p, pos); pos += 4;
                                if (chunk == 0) break;
                                ms.Write(p, pos, chunk); pos += chunk;
                            }
                            b = ms.ToArray();
                        }
                        else
                        {
                            int len = BitConverter.ToUInt16(p, pos); pos += 2;
                            if (len == 0xFFFF) return (t, null);
                            b = p.Skip(pos).Take(len).ToArray(); pos += len;
                        }
                        if (!text) return (t, b);
                        return (t, unicode ? Encoding.Unicode.GetString(b) : Conv.Latin.GetString(b));
                    }
                case 0x22: case 0x23: case 0x63:
                    {
                        pos += 4;
                        if (type != 0x22) pos += 5;
                        var t = new SqlType(type == 0x22 ? "image" : type == 0x23 ? "text" : "ntext", -1);
                        int len = BitConverter.ToInt32(p, pos); pos += 4;
                        if (len == -1) return (t, null);
                        var b = p.Skip(pos).Take(len).ToArray(); pos += len;
                        return (t, type == 0x22 ? b : type == 0x63 ? Encoding.Unicode.GetString(b) : (object)Conv.Latin.GetString(b));
                    }
                default:
                    // Parameters of xml, sql_variant, table-valued and user-defined types are
                    // rejected here, whereas SQL Server accepts them.
                    throw new TsqlException(8016, "The incoming tabular data stream (TDS) remote procedure call (RPC) protocol stream is incorrect. Parameter type 0x" + type.ToString("X2") + " is not supported.");
            }
        }

        static decimal Pow10(int n) { decimal r = 1; for (int i = 0; i < n; i++) r *= 10; return r; }
    }
}
