/*
 * Runs stored procedures on a new connection per call. CreateCommand opens a connection from the
 * SQLCONNECTIONSTRING setting and attaches the parameters, and each RunProc overload then decides
 * who closes it. The reader overloads hand that duty to the caller through
 * CommandBehavior.CloseConnection, while the non-query overload closes the connection itself.
 * CreateInParam builds entries for the parameter arrays, and ConvertdrTodt buffers a reader into a
 * DataTable so the reader is closed before binding.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Configuration;
using System.Diagnostics;

/// <summary>
/// 存储过程的数据访问：每次调用都打开一个新的连接
/// </summary>
public class SQLHelper
{
    public SQLHelper()
    {
    }

    /// <summary>
    /// Returns with the connection already open, and the caller owns it. A null prams adds no
    /// parameters.
    /// </summary>
    private SqlCommand CreateCommand(string procName, SqlParameter[] prams)
    {
        SqlConnection conn = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
        SqlCommand cmd = new SqlCommand(procName.Trim(), conn);
        cmd.CommandType = CommandType.StoredProcedure;
        if (prams != null)
        {
            foreach (SqlParameter parameter in prams)
                cmd.Parameters.Add(parameter);
        }
        conn.Open();
        return cmd;
    }

    /// <summary>
    /// 执行存储过程，返回的SqlDataReader关闭时同时关闭连接
    /// </summary>
    public void RunProc(string procName, out SqlDataReader dataReader)
    {
        RunProc(procName, null, out dataReader);
    }

    public void RunProc(string procName, SqlParameter[] prams, out SqlDataReader dataReader)
    {
        SqlCommand cmd = CreateCommand(procName, prams);
        try
        {
            // With CloseConnection, closing the reader also closes the connection, so callers must
            // close every reader they get.
            dataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection);
        }
        catch
        {
            // If ExecuteReader throws, there is no reader to close the connection, so it is closed
            // here before rethrowing.
            cmd.Connection.Close();
            throw;
        }
    }

    /// <summary>
    /// 执行存储过程，返回受影响的行数
    /// </summary>
    public int RunProc(string procName, SqlParameter[] prams)
    {
        SqlCommand cmd = CreateCommand(procName, prams);
        try
        {
            return cmd.ExecuteNonQuery();
        }
        finally
        {
            // Runs whether ExecuteNonQuery succeeds or throws.
            cmd.Connection.Close();
        }
    }

    /// <summary>
    /// 生成输入参数
    /// </summary>
    public SqlParameter CreateInParam(string ParamName, SqlDbType DbType, int Size, object Value)
    {
        SqlParameter param = new SqlParameter(ParamName, DbType, Size);
        param.Direction = ParameterDirection.Input;
        // A C# null maps to DBNull.Value so the procedure receives SQL NULL.
        param.Value = Value ?? DBNull.Value;
        return param;
    }

    /// <summary>
    /// 把SqlDataReader的全部行读入一个DataTable，并关闭SqlDataReader
    /// </summary>
    public static DataTable ConvertdrTodt(SqlDataReader reader)
    {
        DataTable dt = new DataTable();
        try
        {
            for (int i = 0; i < reader.FieldCount; i++)
                dt.Columns.Add(reader.GetName(i), reader.GetFieldType(i));
            // One buffer is reused for every row, and Rows.Add copies its values into a new row.
            // An empty result gives a table with columns but no rows.
            object[] values = new object[reader.FieldCount];
            while (reader.Read())
            {
                reader.GetValues(values);
                dt.Rows.Add(values);
            }
        }
        finally
        {
            reader.Close();
        }
        return dt;
    }

    /// <summary>
    /// 记录错误信息
    /// </summary>
    public static void CreateErrorMsg(string sMessage)
    {
        // Any exception from tracing is swallowed, so logging never breaks the caller.
        try
        {
            Trace.TraceError(sMessage);
        }
        catch
        {
        }
    }
}
