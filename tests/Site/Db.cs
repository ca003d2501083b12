using System;
using System.Data;
using System.Data.SqlClient;

namespace Site
{
    /// <summary>
    /// Makes and reads test data in the site's database, through the same SQL Server connection the site uses.
    /// Values go in as parameters: Db.Scalar("select count(*) from wan_Game where GameName=@p0", name).
    /// </summary>
    public static class Db
    {
        public static readonly string ConnectionString = Environment.GetEnvironmentVariable("SQLCONNECTIONSTRING")
            ?? "Data Source=127.0.0.1,1433;Initial Catalog=wan;User ID=wan;Password=wan";

        public static int Execute(string sql, params object[] values) => Run(sql, values, c => c.ExecuteNonQuery());

        public static object Scalar(string sql, params object[] values) => Run(sql, values, c => c.ExecuteScalar());

        public static DataTable Table(string sql, params object[] values) => Run(sql, values, c =>
        {
            var table = new DataTable();
            new SqlDataAdapter(c).Fill(table);
            return table;
        });

        static T Run<T>(string sql, object[] values, Func<SqlCommand, T> run)
        {
            using (var connection = new SqlConnection(ConnectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                for (int i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("@p" + i, values[i] ?? DBNull.Value);
                connection.Open();
                return run(command);
            }
        }

        /// <summary>A password as the site stores it (Users.Encrypt: MD5 of the UTF-16 text, "XX-XX-..." hex).</summary>
        public static string Hash(string password) =>
            BitConverter.ToString(System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.Unicode.GetBytes(password)));

        /// <summary>A name no earlier run has used, for the rows a test makes.</summary>
        public static string Unique(string prefix) => prefix + DateTime.Now.ToString("MMddHHmmssfff") + System.Threading.Interlocked.Increment(ref made);

        static int made = 100;
    }
}
