// SqlServer: stands in for Microsoft SQL Server (the TDS protocol, as the site's SqlClient speaks it)
// and hands each call on to MariaDB through MySqlConnector. SQL Server itself can't be had here.
//
//   dotnet SqlServer.dll <port> "<MySqlConnector connection string>"
//
// Listens on 127.0.0.1:<port>; every client connection gets its own thread and its own MariaDB
// session for as long as it stays open. Set SQLSERVER_TRACE=1 to log every statement.
// Only the T-SQL that the site sends and MariaDB lacks is rewritten (see SqlText below).
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using MySqlConnector;

namespace SqlServerStandIn
{
    static class Program
    {
        internal static string MariaDb;
        internal static Encoding Ansi;   // code page 936 (GBK): the collation sent at login names it
        internal static bool Trace;
        static readonly object LogLock = new object();

        static int Main(string[] args)
        {
            if (args.Length != 2 || !int.TryParse(args[0], out int port))
            {
                Console.Error.WriteLine("usage: SqlServer <port> \"<MySqlConnector connection string>\"");
                return 2;
            }
            Encoding.RegisterProvider(CodePagesEncodingProvider.Instance);
            Ansi = Encoding.GetEncoding(936);
            var csb = new MySqlConnectionStringBuilder(args[1])
            {
                TreatTinyAsBoolean = false,    // flag columns are read as numbers, never as True/False
                ConvertZeroDateTime = true,    // 0000-00-00 becomes NULL on the way out
                NoBackslashEscapes = true,     // each session runs with NO_BACKSLASH_ESCAPES, as T-SQL strings do
                CharacterSet = "utf8mb4",
                Pooling = false,               // one MariaDB session per client connection, opened and closed with it
            };
            MariaDb = csb.ConnectionString;
            Trace = Environment.GetEnvironmentVariable("SQLSERVER_TRACE") == "1";

            var listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Log($"SQL Server stand-in listening on 127.0.0.1:{port}, MariaDB {csb.Server}:{csb.Port}/{csb.Database}");
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                new Thread(() => new TdsSession(client).Run()) { IsBackground = true }.Start();
            }
        }

        internal static void Log(string line)
        {
            lock (LogLock) Console.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {line}");
        }
    }

    /// <summary>The T-SQL rewrites (only what MariaDB lacks) and the SET options that are dropped.</summary>
    static class SqlText
    {
        static readonly Regex Literal = new Regex(@"'(?:[^']|'')*'", RegexOptions.Compiled);
        static readonly Regex Masked = new Regex("\u0001(\\d+)\u0002", RegexOptions.Compiled);
        // DELETE table WHERE ... -> DELETE FROM table WHERE ...
        static readonly Regex DeleteNoFrom = new Regex(@"\bdelete\s+(?!from\b)(?=[A-Za-z_\[`])",
            RegexOptions.IgnoreCase | RegexOptions.Compiled);
        static readonly Regex GetDate = new Regex(@"\bgetdate\s*\(\s*\)", RegexOptions.IgnoreCase | RegexOptions.Compiled);
        static readonly Regex DateDiffDay = new Regex(@"\bdatediff\s*\(\s*(?:day|dd|d)\s*,",
            RegexOptions.IgnoreCase | RegexOptions.Compiled);
        // Session options a SQL Server client may send on its own (SET FMTONLY ON for schema-only reads, ...).
        static readonly Regex SetOption = new Regex(
            @"(?<=^|[;\s])SET\s+(?:(?:FMTONLY|NO_BROWSETABLE|NOCOUNT|XACT_ABORT|ARITHABORT|QUOTED_IDENTIFIER|CONCAT_NULL_YIELDS_NULL|" +
            @"NUMERIC_ROUNDABORT|IMPLICIT_TRANSACTIONS|CURSOR_CLOSE_ON_COMMIT|ANSI_\w+)\s+(?:ON|OFF)|TEXTSIZE\s+-?\d+|DATEFORMAT\s+[a-z]{3}|" +
            @"DATEFIRST\s+\d|LANGUAGE\s+\w+|LOCK_TIMEOUT\s+-?\d+|DEADLOCK_PRIORITY\s+\w+)\b\s*;?",
            RegexOptions.IgnoreCase | RegexOptions.Compiled);
        static readonly Regex EmptyStatements = new Regex(@"^\s*;+|(?<=;)\s*;+", RegexOptions.Compiled);

        public static string Rewrite(string sql)
        {
            // String literals are set aside first so that nothing inside them is touched.
            var literals = new List<string>();
            string s = Literal.Replace(sql, m => { literals.Add(m.Value); return "\u0001" + (literals.Count - 1) + "\u0002"; });
            s = SetOption.Replace(s, "");
            s = EmptyStatements.Replace(s, "");
            s = DeleteNoFrom.Replace(s, "DELETE FROM ");
            s = GetDate.Replace(s, "NOW()");
            s = RewriteDateDiff(s);
            return Masked.Replace(s, m => literals[int.Parse(m.Groups[1].Value)]);
        }

        // datediff(day, a, b) -> DATEDIFF(b, a): MariaDB's DATEDIFF counts days as first minus second.
        static string RewriteDateDiff(string s)
        {
            for (Match m = DateDiffDay.Match(s); m.Success; m = DateDiffDay.Match(s))
            {
                int start = m.Index + m.Length, depth = 0, comma = -1, end = -1;
                for (int i = start; i < s.Length && end < 0; i++)
                {
                    char c = s[i];
                    if (c == '(') depth++;
                    else if (c == ')') { if (depth == 0) end = i; else depth--; }
                    else if (c == ',' && depth == 0 && comma < 0) comma = i;
                }
                if (comma < 0 || end < 0) break;   // malformed: leave it to MariaDB to complain
                string a = s.Substring(start, comma - start).Trim(), b = s.Substring(comma + 1, end - comma - 1).Trim();
                s = s.Substring(0, m.Index) + "DATEDIFF(" + b + ", " + a + ")" + s.Substring(end + 1);
            }
            return s;
        }
    }
}
