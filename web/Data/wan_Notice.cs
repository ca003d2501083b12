/*
 * Wraps notice and movement queries in stored procedure calls. Each method builds its own
 * SQLHelper and input parameters and hands them to RunProc. Lookup methods return the
 * SqlDataReader that RunProc fills through its out parameter, so the caller reads and disposes of
 * it. Write methods return RunProc's integer result or nothing. Failures are rethrown as a plain
 * Exception with the same message and the original as InnerException, and some methods first pass
 * the message to SQLHelper.CreateErrorMsg.
 */
using System;
using System.Data;
using System.Data.SqlClient;

	/// <summary>
	/// public: The function to Get,Update,Drop or add the information about Notice
	/// </summary>
public class wan_Notice
{
	public wan_Notice()
	{}

    /// <summary>
    /// Passes the ID to Pr_GetNoticeByID as a 4-byte Int input parameter, and returns the reader
    /// only when RunProc completes without throwing.
    /// </summary>
    public SqlDataReader GetNoticeByID(int nNoticeID)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        SqlParameter[] parms = 
        {
            cSQLHelper.CreateInParam("@NoticeID", SqlDbType.Int, 4, nNoticeID)
        };

        try
        {
            cSQLHelper.RunProc("Pr_GetNoticeByID", parms, out cSqlDataReader);
        }
        catch (Exception ex)
        {
            // Every exception type is caught here, so the message goes to CreateErrorMsg before
            // the exception is wrapped and rethrown.
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }

    /// <summary>
    /// Runs Pr_GetNotice with no parameters through the RunProc overload that takes only the out
    /// reader.
    /// </summary>
    public SqlDataReader GetNotice()
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        try
        {
            cSQLHelper.RunProc("Pr_GetNotice", out cSqlDataReader);
        }
        catch (SqlException ex)
        {
            // Only SqlException is caught and wrapped, with no CreateErrorMsg call, so any other
            // exception type reaches the caller unchanged.
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }

    public SqlDataReader GetNoticeAll()
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        try
        {
            cSQLHelper.RunProc("Pr_GetNoticeAll", out cSqlDataReader);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }

    /// <summary>
    /// Runs Pr_DeleteNotice through the overload that has no out reader, and discards its return
    /// value.
    /// </summary>
    public void DeleteNotice(int nNoticeID)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlParameter[] parms =
        {
            cSQLHelper.CreateInParam("@NoticeID",SqlDbType.Int,4,nNoticeID)
        };

        try
        {
            cSQLHelper.RunProc("Pr_DeleteNotice", parms);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }

    }

    /// <summary>
    /// The VarChar sizes set the declared parameter lengths: 200 for the title and 6000 for the
    /// body.
    /// </summary>
    public int UpdateNotice(int nNoticeID, string sNoticeTitle, string sNoticeBody,int nUserID)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlParameter[] parms =
        {
            cSQLHelper.CreateInParam("@NoticeID",           SqlDbType.Int,      4,   nNoticeID),
            cSQLHelper.CreateInParam("@NoticeTitle",        SqlDbType.VarChar,  200, sNoticeTitle),
            cSQLHelper.CreateInParam("@NoticeBody",         SqlDbType.VarChar,  6000,sNoticeBody),
            cSQLHelper.CreateInParam("@UserID",             SqlDbType.Int,      4,   nUserID)
        };

        int nRowUpdated;

        try
        {
            // The returned value is whatever RunProc yields for Pr_UpDateNotice; unlike
            // DeleteNotice, this method makes no CreateErrorMsg call on failure.
            nRowUpdated = cSQLHelper.RunProc("Pr_UpDateNotice", parms);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return nRowUpdated;
    }

    /// <summary>
    /// Uses the same title and body sizes as UpdateNotice, but takes the user ID first and no
    /// notice ID.
    /// </summary>
    public int AddNotice(int nUserID,string sNoticeTitle, string sNoticeBody)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlParameter[] parms =
        {
            cSQLHelper.CreateInParam("@UserID",         SqlDbType.Int,      4,   nUserID),
            cSQLHelper.CreateInParam("@NoticeTitle",    SqlDbType.VarChar,  200, sNoticeTitle),
            cSQLHelper.CreateInParam("@NoticeBody",     SqlDbType.VarChar,  6000,sNoticeBody)
        };

        int nRowUpdated;

        try
        {
            nRowUpdated = cSQLHelper.RunProc("Pr_AddNotice", parms);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return nRowUpdated;
    }

    public SqlDataReader GetPracticeNoticeByPracticeID(int nPracticeID)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        SqlParameter[] parms = 
        {
            cSQLHelper.CreateInParam("@PracticeID", SqlDbType.Int, 4, nPracticeID)
        };

        try
        {
            cSQLHelper.RunProc("Pr_GetPracticeNoticeByPracticeID", parms, out cSqlDataReader);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }
    public SqlDataReader GetMoveMentByMentID(int nMoveMentID)
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        SqlParameter[] parms = 
        {
            cSQLHelper.CreateInParam("@MoveMentID", SqlDbType.Int, 4, nMoveMentID)
        };

        try
        {
            cSQLHelper.RunProc("Pr_GetMoveMentByMentID", parms, out cSqlDataReader);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }

    public SqlDataReader GetMoveMentTitle()
    {
        SQLHelper cSQLHelper = new SQLHelper();

        SqlDataReader cSqlDataReader = null;

        try
        {
            cSQLHelper.RunProc("Pr_GetMoveMentTitle", out cSqlDataReader);
        }
        catch (SqlException ex)
        {
            // As in GetNotice, only SqlException is wrapped here.
            throw new Exception(ex.Message, ex);
        }
        return cSqlDataReader;
    }
}
