// Part of the SQL Server stand-in (see Program.cs). One client connection: TDS 7.4 requests in (PRELOGIN, LOGIN7, SQL batch, RPC, attention),
// MariaDB calls made on the session's own MySqlConnection, TDS tokens out.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Numerics;
using System.Text;
using MySqlConnector;

namespace SqlServerStandIn
{
    sealed class ClientGoneException : Exception
    {
        public ClientGoneException(Exception inner) : base(inner.Message, inner) { }
    }

    sealed class TdsSession
    {
        // Packet types
        const byte SqlBatch = 1, Rpc = 3, Reply = 4, Attention = 6, Login7 = 16, PreLogin = 18;
        // Tokens
        const byte TokColMetadata = 0x81, TokError = 0xAA, TokLoginAck = 0xAD, TokRow = 0xD1, TokEnvChange = 0xE3,
            TokReturnStatus = 0x79, TokDone = 0xFD, TokDoneProc = 0xFE, TokDoneInProc = 0xFF;
        // DONE status bits and command codes
        const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttn = 0x20;
        const ushort CmdSelect = 0xC1, CmdDml = 0xC5, CmdExec = 0xE0;
        // Chinese_PRC_CI_AS: LCID 0x0804 (code page 936), ignore case/kana/width, sort id 0.
        static readonly byte[] Collation = { 0x04, 0x08, 0xD0, 0x00, 0x00 };
        static readonly DateTime SqlEpoch = new DateTime(1900, 1, 1), SqlMinDate = new DateTime(1753, 1, 1);
        const double TicksPer300th = TimeSpan.TicksPerSecond / 300.0;

        readonly TcpClient client;
        readonly NetworkStream net;
        readonly Buf outBuf = new Buf();
        int packetSize = 4096;
        byte packetId;
        MySqlConnection db;
        DateTime lastUsed;
        readonly string peer;

        public TdsSession(TcpClient client)
        {
            this.client = client;
            client.NoDelay = true;
            net = client.GetStream();
            peer = client.Client.RemoteEndPoint?.ToString();
        }

        public void Run()
        {
            try
            {
                while (true)
                {
                    byte[] msg = ReadMessage(out byte type, out byte status);
                    if (msg == null) break;
                    switch (type)
                    {
                        case PreLogin: AnswerPreLogin(); break;
                        case Login7: AnswerLogin(msg); break;
                        case SqlBatch:
                        case Rpc:
                            // A reset-connection flag is only acknowledged here: the MariaDB
                            // session keeps its variables, temporary tables and open transactions.
                            // SQL Server resets that session state before running the request.
                            if ((status & 0x18) != 0) EnvChange(18, new byte[0], new byte[0]);   // reset-connection ack
                            if (type == SqlBatch) Batch(msg); else RpcCall(msg);
                            break;
                        // This only acknowledges the Attention. Each request has already run to
                        // its end before the next message is read, so nothing is cancelled. SQL
                        // Server stops the running request instead.
                        case Attention: Done(TokDone, DoneAttn, 0, 0); break;
                        default:
                            // Transaction-manager requests (type 14) and bulk-load data (type 7)
                            // end here with an error. SQL Server handles both.
                            Error(50000, $"The SQL Server stand-in does not handle TDS packet type {type}.");
                            Done(TokDone, DoneError, 0, 0);
                            break;
                    }
                    if (outBuf.Stream.Length > 0) Flush(true);
                }
            }
            catch (ClientGoneException) { }
            catch (IOException) { }
            catch (Exception e) { Program.Log($"{peer}: session ended: {e}"); }
            finally
            {
                try { db?.Dispose(); } catch { }
                client.Dispose();
            }
        }

        // ---------------------------------------------------------------- packets

        byte[] ReadMessage(out byte type, out byte status)
        {
            type = status = 0;
            var body = new MemoryStream();
            var header = new byte[8];
            bool first = true;
            while (true)
            {
                if (!ReadFully(header, header.Length)) return null;
                if (first) { type = header[0]; status = header[1]; first = false; }
                int len = (header[2] << 8) | header[3];
                var data = new byte[Math.Max(0, len - 8)];
                if (!ReadFully(data, data.Length)) return null;
                body.Write(data, 0, data.Length);
                if ((header[1] & 1) != 0) return body.ToArray();
            }
        }

        bool ReadFully(byte[] buf, int count)
        {
            int got = 0;
            while (got < count)
            {
                int n = net.Read(buf, got, count - got);
                if (n <= 0) return false;
                got += n;
            }
            return true;
        }

        // Sends what is buffered as reply packets; without eom only whole packets go and the rest waits.
        void Flush(bool eom)
        {
            byte[] data = outBuf.Stream.GetBuffer();
            int len = (int)outBuf.Stream.Length, max = packetSize - 8, off = 0;
            try
            {
                while (len - off > max || (eom && off < len))
                {
                    int n = Math.Min(max, len - off);
                    bool last = eom && off + n == len;
                    packetId++;
                    var h = new byte[] { Reply, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 0, packetId, 0 };
                    net.Write(h, 0, 8);
                    net.Write(data, off, n);
                    off += n;
                    if (last) break;
                }
            }
            catch (Exception e) when (e is IOException || e is SocketException || e is ObjectDisposedException)
            {
                throw new ClientGoneException(e);
            }
            byte[] rest = new byte[len - off];
            Array.Copy(data, off, rest, 0, rest.Length);
            outBuf.Stream.SetLength(0);
            outBuf.Stream.Write(rest, 0, rest.Length);
            if (eom) packetId = 0;
        }

        // ---------------------------------------------------------------- login

        void AnswerPreLogin()
        {
            // VERSION 11.0.3128, ENCRYPTION = not supported, INSTOPT ok, THREADID empty, MARS off
            var opts = new (byte, byte[])[] { (0, new byte[] { 11, 0, 0x0C, 0x38, 0, 0 }), (1, new byte[] { 2 }),
                (2, new byte[] { 0 }), (3, new byte[0]), (4, new byte[] { 0 }) };
            int offset = opts.Length * 5 + 1;
            var head = new Buf();
            var data = new Buf();
            foreach (var (token, value) in opts)
            {
                head.U8(token); head.U16BE(offset + (int)data.Stream.Length); head.U16BE(value.Length);
                data.Bytes(value);
            }
            head.U8(0xFF);
            outBuf.Bytes(head.ToArray());
            outBuf.Bytes(data.ToArray());
        }

        void AnswerLogin(byte[] msg)
        {
            // Only the packet size and database name are read from LOGIN7. User name and password
            // are never checked, so any login succeeds once MariaDB opens, unlike SQL Server,
            // which authenticates the login.
            var r = new Reader(msg);
            int requested = BitConverter.ToInt32(msg, 8);
            string database = r.StringAt(68);
            if (string.IsNullOrEmpty(database)) database = new MySqlConnectionStringBuilder(Program.MariaDb).Database;
            try
            {
                OpenDb();
            }
            catch (Exception e)
            {
                Program.Log($"{peer}: login failed: {e.Message}");
                Error(18456, "Login failed: MariaDB said: " + e.Message, 14);
                Done(TokDone, DoneError, 0, 0);
                return;
            }
            // The requested database is only echoed back. The MariaDB session stays on the
            // database in its connection string, and the old value is always "master". SQL Server
            // switches to the requested database, or fails the login if it doesn't exist.
            EnvChange(1, UnicodeB(database), UnicodeB("master"));
            EnvChange(7, Collation, new byte[0]);
            var ack = new Buf();
            ack.U8(1);                                      // interface: T-SQL
            ack.Bytes(new byte[] { 0x74, 0x00, 0x00, 0x04 }); // TDS 7.4
            ack.BVarChar("Microsoft SQL Server");
            ack.Bytes(new byte[] { 11, 0, 0x0C, 0x38 });      // 11.0.3128
            Token(TokLoginAck, ack);
            int size = requested >= 512 && requested <= 32767 ? requested : 4096;
            EnvChange(4, UnicodeB(size.ToString(CultureInfo.InvariantCulture)), UnicodeB("4096"));
            Done(TokDone, 0, 0, 0);
            Flush(true);   // still in packets of the old size
            packetSize = size;
        }

        void OpenDb()
        {
            // A session idle for a while may have been dropped by MariaDB (wait_timeout): check it first.
            if (db != null && db.State == ConnectionState.Open && DateTime.UtcNow - lastUsed > TimeSpan.FromMinutes(1) && !db.Ping())
                db.Close();
            lastUsed = DateTime.UtcNow;
            if (db != null && db.State == ConnectionState.Open) return;
            db?.Dispose();
            db = new MySqlConnection(Program.MariaDb);
            db.Open();
            using var cmd = new MySqlCommand("SET SESSION sql_mode = CONCAT(@@sql_mode, ',NO_BACKSLASH_ESCAPES')", db);
            cmd.ExecuteNonQuery();
        }

        // ---------------------------------------------------------------- requests

        static int SkipAllHeaders(byte[] msg) => msg.Length >= 4 ? BitConverter.ToInt32(msg, 0) : 0;

        void Batch(byte[] msg)
        {
            int start = SkipAllHeaders(msg);
            string sql = Encoding.Unicode.GetString(msg, start, msg.Length - start);
            Execute(SqlText.Rewrite(sql), new List<MySqlParameter>(), false, sql);
        }

        void RpcCall(byte[] msg)
        {
            var r = new Reader(msg) { Pos = SkipAllHeaders(msg) };
            while (r.Pos < msg.Length)
            {
                string name;
                int n = r.U16();
                if (n == 0xFFFF)
                {
                    int id = r.U16();
                    // Only procedure id 10 maps to a name. Other numbered system procedures, such
                    // as sp_prepare (11) or sp_prepexec (13), become a name like "#11" that the
                    // CALL path can't run. SQL Server runs them.
                    name = id == 10 ? "sp_executesql" : "#" + id;
                }
                else name = r.Ucs2(n);
                r.U16();   // option flags
                var values = new List<(string, object)>();
                string problem = null;
                while (r.Pos < msg.Length && msg[r.Pos] != 0x80 && msg[r.Pos] != 0xFF)
                {
                    string pname = r.Ucs2(r.U8());
                    r.U8();   // status flags
                    try { values.Add((pname, ReadParamValue(r))); }
                    catch (NotSupportedException e) { problem = e.Message; r.Pos = msg.Length; }
                }
                if (r.Pos < msg.Length) r.Pos++;   // batch separator
                if (problem != null)
                {
                    Error(50000, problem);
                    Done(TokDoneProc, DoneError, CmdExec, 0);
                    break;
                }
                OneRpc(name, values);
            }
        }

        void OneRpc(string name, List<(string Name, object Value)> values)
        {
            string proc = name.Trim();
            int dot = proc.LastIndexOf('.');
            if (dot >= 0) proc = proc.Substring(dot + 1);
            proc = proc.Trim('[', ']', '`', ' ');
            var ps = new List<MySqlParameter>();
            if (proc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                // The parameter-definition string (the second value) is not read, so types, OUTPUT
                // markers and defaults declared there have no effect here.
                string stmt = values.Count > 0 ? values[0].Value as string ?? "" : "";
                // Output parameters are never sent back. SQL Server returns them in RETURNVALUE
                // tokens after the call.
                for (int i = 2; i < values.Count; i++)
                    ps.Add(new MySqlParameter(values[i].Name, values[i].Value ?? DBNull.Value));
                Execute(SqlText.Rewrite(stmt), ps, true, stmt);
            }
            else if (proc.Equals("sp_reset_connection", StringComparison.OrdinalIgnoreCase))
            {
                Done(TokDoneProc, 0, CmdExec, 0);
            }
            else
            {
                // The site passes every parameter in declaration order: call positionally.
                var marks = new StringBuilder();
                foreach (var v in values)
                {
                    marks.Append(marks.Length == 0 ? "?" : ",?");
                    ps.Add(new MySqlParameter { Value = v.Value ?? DBNull.Value });
                }
                // Parameter names are dropped and values are passed by position. SQL Server binds
                // named parameters by name and lets defaulted ones be left out.
                Execute($"CALL `{proc.Replace("`", "")}`({marks})", ps, true, name);
            }
        }

        // Runs one batch (or procedure call) on MariaDB and writes its results, counts and errors.
        void Execute(string sql, List<MySqlParameter> ps, bool inProc, string original)
        {
            if (Program.Trace)
                Program.Log($"{peer}: {sql}" + (ps.Count > 0 ? "  -- " + string.Join(", ", ps.ConvertAll(p => $"{p.ParameterName}={p.Value}")) : ""));
            byte doneTok = inProc ? TokDoneInProc : TokDone;
            bool pending = false;   // a result set whose DONE waits to learn whether more follows
            long pendingRows = 0;
            void FlushPending(ushort more)
            {
                if (pending) Done(doneTok, (ushort)(DoneCount | more), CmdSelect, pendingRows);
                pending = false;
            }
            long affected = -1;
            bool failed = false, hadResults = false;
            if (sql.Trim().Length > 0)
            {
                try
                {
                    OpenDb();
                    using var cmd = new MySqlCommand(sql, db);
                    foreach (var p in ps) cmd.Parameters.Add(p);
                    using var reader = cmd.ExecuteReader();
                    do
                    {
                        if (reader.FieldCount == 0) continue;
                        FlushPending(DoneMore);
                        pendingRows = WriteResultSet(reader);
                        pending = hadResults = true;
                    } while (reader.NextResult());
                    affected = reader.RecordsAffected;
                }
                catch (ClientGoneException) { throw; }
                catch (Exception e)
                {
                    failed = true;
                    FlushPending(DoneMore);
                    // Error numbers are MariaDB's own (50000 when there is none), not SQL
                    // Server's. Client code that tests for a specific SQL Server error number will
                    // not see it.
                    int number = e is MySqlException me && me.Number != 0 ? me.Number : 50000;
                    Program.Log($"{peer}: error {number}: {e.Message}\n    SQL: {original}");
                    Error(number, e.Message);   // a broken MariaDB session is opened again on the next call
                }
            }
            FlushPending(inProc || failed || affected >= 0 ? DoneMore : (ushort)0);
            if (!inProc)
            {
                if (failed) Done(TokDone, DoneError, 0, 0);
                else if (affected >= 0) Done(TokDone, DoneCount, CmdDml, affected);
                else if (!hadResults) Done(TokDone, 0, 0, 0);
                return;
            }
            if (!failed && affected >= 0) Done(TokDoneInProc, DoneMore | DoneCount, CmdDml, affected);
            // The return status is always 0. SQL Server sends the value of the procedure's RETURN
            // statement.
            if (!failed) { outBuf.U8(TokReturnStatus); outBuf.I32(0); }
            Done(TokDoneProc, failed ? DoneError : (ushort)0, CmdExec, 0);
        }

        // ---------------------------------------------------------------- parameters in

        object ReadParamValue(Reader r)
        {
            byte t = r.U8();
            switch (t)
            {
                case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F:   // INTN BITN FLTN MONEYN DATETIMN
                {
                    r.U8();
                    int len = r.U8();
                    return len == 0 ? null : FixedValue(t, len, r);
                }
                case 0x30: return FixedValue(0x26, 1, r);   // INT1
                case 0x34: return FixedValue(0x26, 2, r);   // INT2
                case 0x38: return FixedValue(0x26, 4, r);   // INT4
                case 0x7F: return FixedValue(0x26, 8, r);   // INT8
                case 0x32: return FixedValue(0x68, 1, r);   // BIT
                case 0x3B: return FixedValue(0x6D, 4, r);   // REAL
                case 0x3E: return FixedValue(0x6D, 8, r);   // FLOAT
                case 0x7A: return FixedValue(0x6E, 4, r);   // SMALLMONEY
                case 0x3C: return FixedValue(0x6E, 8, r);   // MONEY
                case 0x3A: return FixedValue(0x6F, 4, r);   // SMALLDATETIME
                case 0x3D: return FixedValue(0x6F, 8, r);   // DATETIME
                case 0x6A: case 0x6C:                       // DECIMALN NUMERICN
                {
                    r.U8(); r.U8();
                    int scale = r.U8(), len = r.U8();
                    if (len == 0) return null;
                    bool positive = r.U8() == 1;
                    var mag = new BigInteger(r.Bytes(len - 1), isUnsigned: true);
                    decimal d = (decimal)mag / (decimal)BigInteger.Pow(10, scale);
                    return positive ? d : -d;
                }
                case 0xA7: case 0xAF: case 0xE7: case 0xEF:   // BIGVARCHAR BIGCHAR NVARCHAR NCHAR
                case 0xA5: case 0xAD:                         // BIGVARBINARY BIGBINARY
                {
                    int max = r.U16();
                    if (t != 0xA5 && t != 0xAD) r.Bytes(5);   // collation
                    byte[] bytes;
                    if (max == 0xFFFF) bytes = r.Plp();
                    else { int len = r.U16(); bytes = len == 0xFFFF ? null : r.Bytes(len); }
                    return Decode(t, bytes);
                }
                case 0x23: case 0x63: case 0x22:   // TEXT NTEXT IMAGE
                {
                    r.I32();
                    if (t != 0x22) r.Bytes(5);
                    int len = r.I32();
                    return len == -1 ? null : Decode(t, r.Bytes(len));
                }
                case 0x24:   // UNIQUEIDENTIFIER
                {
                    r.U8();
                    int len = r.U8();
                    return len == 0 ? null : new Guid(r.Bytes(16)).ToString();
                }
                default:
                    // Parameters of types such as date, time, datetime2, datetimeoffset, xml or
                    // table-valued types end the whole RPC request here with an error. SQL Server
                    // accepts all of them.
                    throw new NotSupportedException($"The SQL Server stand-in does not take parameters of TDS type 0x{t:X2}.");
            }
        }

        static object Decode(byte t, byte[] bytes)
        {
            if (bytes == null) return null;
            if (t == 0xE7 || t == 0xEF || t == 0x63) return Encoding.Unicode.GetString(bytes);
            // varchar, char and text parameters are always decoded as code page 936, whatever
            // collation the client sent with them (skipped above). SQL Server uses that
            // collation's code page.
            if (t == 0xA7 || t == 0xAF || t == 0x23) return Program.Ansi.GetString(bytes);
            return bytes;
        }

        static object FixedValue(byte t, int len, Reader r)
        {
            switch (t)
            {
                case 0x26: return len == 1 ? r.U8() : len == 2 ? (short)r.U16() : len == 4 ? r.I32() : (object)r.I64();
                case 0x68: return r.U8() != 0;
                case 0x6D: return len == 4 ? BitConverter.ToSingle(r.Bytes(4), 0) : (object)BitConverter.ToDouble(r.Bytes(8), 0);
                case 0x6E:
                    if (len == 4) return r.I32() / 10000m;
                    long hi = r.I32(), lo = (uint)r.I32();
                    return ((hi << 32) | lo) / 10000m;
                default:   // DATETIMN
                    if (len == 4) { int days = r.U16(), mins = r.U16(); return SqlEpoch.AddDays(days).AddMinutes(mins); }
                    int d = r.I32();
                    uint ticks = (uint)r.I32();
                    return SqlEpoch.AddDays(d).AddTicks((long)Math.Round(ticks * TicksPer300th / TimeSpan.TicksPerMillisecond) * TimeSpan.TicksPerMillisecond);
            }
        }

        // ---------------------------------------------------------------- results out

        enum Kind { Int, BigInt, Bit, Real, Float, Decimal, DateTime, NVarChar, NVarCharMax, VarBinaryMax }

        long WriteResultSet(MySqlDataReader reader)
        {
            var schema = reader.GetColumnSchema();
            int n = reader.FieldCount;
            var kinds = new Kind[n];
            var scales = new byte[n];
            var meta = new Buf();
            meta.U16(n);
            for (int i = 0; i < n; i++)
            {
                var col = schema[i];
                Type type = reader.GetFieldType(i);
                Kind k;
                // Column types are folded into these few kinds: every string becomes nvarchar,
                // every date or time becomes datetime, and every integer of 32 bits or fewer
                // becomes int. SQL Server reports each column's own type and length.
                if (type == typeof(int) || type == typeof(short) || type == typeof(ushort) || type == typeof(sbyte) || type == typeof(byte)) k = Kind.Int;
                else if (type == typeof(long) || type == typeof(uint) || type == typeof(ulong)) k = Kind.BigInt;
                else if (type == typeof(bool)) k = Kind.Bit;
                else if (type == typeof(float)) k = Kind.Real;
                else if (type == typeof(double)) k = Kind.Float;
                else if (type == typeof(decimal)) k = Kind.Decimal;
                else if (type == typeof(DateTime)) k = Kind.DateTime;
                else if (type == typeof(byte[])) k = Kind.VarBinaryMax;
                else if (type == typeof(string) && col.ColumnSize > 0 && col.ColumnSize <= 4000) k = Kind.NVarChar;
                else k = Kind.NVarCharMax;
                kinds[i] = k;
                meta.U32(0);        // user type
                meta.U16(0x0009);   // nullable, updateable-unknown
                switch (k)
                {
                    case Kind.Int: meta.U8(0x26); meta.U8(4); break;
                    case Kind.BigInt: meta.U8(0x26); meta.U8(8); break;
                    case Kind.Bit: meta.U8(0x68); meta.U8(1); break;
                    case Kind.Real: meta.U8(0x6D); meta.U8(4); break;
                    case Kind.Float: meta.U8(0x6D); meta.U8(8); break;
                    case Kind.Decimal:
                        // Precision is always reported as 38, and scale is capped at 10, with 4
                        // used when MariaDB gives none. For example, a decimal(12,2) column goes
                        // out as decimal(38,2), and any value is rounded to that scale in
                        // WriteValue.
                        scales[i] = (byte)Math.Min(col.NumericScale ?? 4, 10);
                        meta.U8(0x6A); meta.U8(17); meta.U8(38); meta.U8(scales[i]);
                        break;
                    case Kind.DateTime: meta.U8(0x6F); meta.U8(8); break;
                    case Kind.NVarChar: meta.U8(0xE7); meta.U16(8000); meta.Bytes(Collation); break;
                    case Kind.NVarCharMax: meta.U8(0xE7); meta.U16(0xFFFF); meta.Bytes(Collation); break;
                    case Kind.VarBinaryMax: meta.U8(0xA5); meta.U16(0xFFFF); break;
                }
                meta.BVarChar(reader.GetName(i));
            }
            outBuf.U8(TokColMetadata);
            outBuf.Bytes(meta.ToArray());

            long rows = 0;
            while (reader.Read())
            {
                long rowStart = outBuf.Stream.Length;
                try
                {
                    outBuf.U8(TokRow);
                    for (int i = 0; i < n; i++) WriteValue(kinds[i], scales[i], reader.IsDBNull(i) ? null : reader.GetValue(i));
                }
                catch
                {
                    outBuf.Stream.SetLength(rowStart);   // never leave half a row before the ERROR token
                    throw;
                }
                rows++;
                if (outBuf.Stream.Length > 4 * packetSize) Flush(false);
            }
            return rows;
        }

        void WriteValue(Kind k, byte scale, object v)
        {
            if (v is DateTime dt0 && dt0 < SqlMinDate) v = null;   // zero dates and dates SQL Server can't hold
            switch (k)
            {
                case Kind.Int: if (v == null) outBuf.U8(0); else { outBuf.U8(4); outBuf.I32(Convert.ToInt32(v)); } break;
                case Kind.BigInt: if (v == null) outBuf.U8(0); else { outBuf.U8(8); outBuf.I64(v is ulong u ? unchecked((long)u) : Convert.ToInt64(v)); } break;
                case Kind.Bit: if (v == null) outBuf.U8(0); else { outBuf.U8(1); outBuf.U8(Convert.ToBoolean(v) ? (byte)1 : (byte)0); } break;
                case Kind.Real: if (v == null) outBuf.U8(0); else { outBuf.U8(4); outBuf.Bytes(BitConverter.GetBytes(Convert.ToSingle(v))); } break;
                case Kind.Float: if (v == null) outBuf.U8(0); else { outBuf.U8(8); outBuf.Bytes(BitConverter.GetBytes(Convert.ToDouble(v))); } break;
                case Kind.Decimal:
                    if (v == null) { outBuf.U8(0); break; }
                    decimal d = decimal.Round((decimal)v, scale, MidpointRounding.AwayFromZero);
                    BigInteger mag = ScaledMantissa(d, scale);
                    outBuf.U8(17);
                    outBuf.U8(d < 0 ? (byte)0 : (byte)1);
                    var bytes = new byte[16];
                    mag.TryWriteBytes(bytes, out _, isUnsigned: true);
                    outBuf.Bytes(bytes);
                    break;
                case Kind.DateTime:
                    if (v == null) { outBuf.U8(0); break; }
                    var t = (DateTime)v;
                    int days = (t.Date - SqlEpoch).Days;
                    long ticks = (long)Math.Round(t.TimeOfDay.Ticks / TicksPer300th);
                    if (ticks >= 300L * 86400) { days++; ticks = 0; }
                    outBuf.U8(8); outBuf.I32(days); outBuf.U32((uint)ticks);
                    break;
                case Kind.NVarChar:
                    if (v == null) { outBuf.U16(0xFFFF); break; }
                    byte[] s = Encoding.Unicode.GetBytes(AsText(v));
                    if (s.Length > 65534) Array.Resize(ref s, 65534);
                    outBuf.U16(s.Length); outBuf.Bytes(s);
                    break;
                case Kind.NVarCharMax:
                case Kind.VarBinaryMax:
                    if (v == null) { outBuf.U64(ulong.MaxValue); break; }
                    byte[] b = k == Kind.VarBinaryMax ? (byte[])v : Encoding.Unicode.GetBytes(AsText(v));
                    outBuf.U64((ulong)b.Length);
                    if (b.Length > 0) { outBuf.U32((uint)b.Length); outBuf.Bytes(b); }
                    outBuf.U32(0);
                    break;
            }
        }

        static BigInteger ScaledMantissa(decimal d, int scale)
        {
            int[] bits = decimal.GetBits(d);
            var mag = new BigInteger((uint)bits[0]) | (new BigInteger((uint)bits[1]) << 32) | (new BigInteger((uint)bits[2]) << 64);
            int current = (bits[3] >> 16) & 0xFF;
            return scale >= current ? mag * BigInteger.Pow(10, scale - current) : mag / BigInteger.Pow(10, current - scale);
        }

        static string AsText(object v) => v switch
        {
            string s => s,
            DateTime d => d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
            IFormattable f => f.ToString(null, CultureInfo.InvariantCulture),
            _ => v.ToString(),
        };

        // ---------------------------------------------------------------- tokens

        void Token(byte token, Buf body)
        {
            byte[] b = body.ToArray();
            outBuf.U8(token); outBuf.U16(b.Length); outBuf.Bytes(b);
        }

        void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            var b = new Buf();
            b.U8(type);
            b.U8(type == 7 || type == 18 ? newValue.Length : newValue.Length / 2); b.Bytes(newValue);
            b.U8(type == 7 || type == 18 ? oldValue.Length : oldValue.Length / 2); b.Bytes(oldValue);
            Token(TokEnvChange, b);
        }

        static byte[] UnicodeB(string s) => Encoding.Unicode.GetBytes(s);

        void Done(byte token, ushort status, ushort cmd, long rows)
        {
            outBuf.U8(token); outBuf.U16(status); outBuf.U16(cmd); outBuf.I64(rows);
        }

        void Error(int number, string message, byte severity = 16)
        {
            var b = new Buf();
            // The error state is always 1.
            b.I32(number); b.U8(1); b.U8(severity);
            if (message.Length > 4000) message = message.Substring(0, 4000);
            b.U16(message.Length); b.Bytes(Encoding.Unicode.GetBytes(message));
            // The server name is always "MariaDB", the procedure name is empty and the line number
            // is always 1. SQL Server fills these in from the failing statement.
            b.BVarChar("MariaDB"); b.BVarChar(""); b.I32(1);
            Token(TokError, b);
        }
    }

    /// <summary>Little-endian writer over a MemoryStream.</summary>
    sealed class Buf
    {
        public readonly MemoryStream Stream = new MemoryStream();
        public void U8(int v) => Stream.WriteByte((byte)v);
        public void U16(int v) { U8(v); U8(v >> 8); }
        public void U16BE(int v) { U8(v >> 8); U8(v); }
        public void I32(int v) => Bytes(BitConverter.GetBytes(v));
        public void U32(uint v) => Bytes(BitConverter.GetBytes(v));
        public void I64(long v) => Bytes(BitConverter.GetBytes(v));
        public void U64(ulong v) => Bytes(BitConverter.GetBytes(v));
        public void Bytes(byte[] b) => Stream.Write(b, 0, b.Length);
        public void BVarChar(string s) { U8(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
        public byte[] ToArray() => Stream.ToArray();
    }

    /// <summary>Little-endian reader over one request message.</summary>
    sealed class Reader
    {
        readonly byte[] b;
        public int Pos;
        public Reader(byte[] b) { this.b = b; }
        public byte U8() => b[Pos++];
        public int U16() { int v = b[Pos] | (b[Pos + 1] << 8); Pos += 2; return v; }
        public int I32() { int v = BitConverter.ToInt32(b, Pos); Pos += 4; return v; }
        public long I64() { long v = BitConverter.ToInt64(b, Pos); Pos += 8; return v; }
        public byte[] Bytes(int n) { var r = new byte[n]; Array.Copy(b, Pos, r, 0, n); Pos += n; return r; }
        public string Ucs2(int chars) => Encoding.Unicode.GetString(Bytes(chars * 2));
        // A LOGIN7 string: offset and length (in characters) stored at the given position.
        public string StringAt(int at)
        {
            int off = b[at] | (b[at + 1] << 8), len = b[at + 2] | (b[at + 3] << 8);
            return off + len * 2 <= b.Length ? Encoding.Unicode.GetString(b, off, len * 2) : "";
        }
        // Partially length-prefixed bytes: total length (or all ones for NULL), then chunks ending with 0.
        public byte[] Plp()
        {
            ulong total = (ulong)I64();
            if (total == ulong.MaxValue) return null;
            var ms = new MemoryStream();
            for (int n = I32(); n != 0; n = I32()) ms.Write(Bytes(n), 0, n);
            return ms.ToArray();
        }
    }
}
