/*
 * Calls stored procedures for help entries and MoveMent records through SQLHelper, one procedure
 * per method. Each method creates its own SQLHelper, builds any input parameters with
 * CreateInParam, and calls RunProc. Read methods hand the resulting SqlDataReader to the caller,
 * while add and update methods return the int that RunProc gives back. Failures are rethrown as a
 * plain Exception with the original message and the original exception as inner; delete methods
 * also pass the message to SQLHelper.CreateErrorMsg first.
 */
using System;
using System.Data;
using System.Data.SqlClient;
/// <summary>
///wan_Help 的摘要说明
/// </summary>
public class wan_Help
{
	public wan_Help()
	{
	}
    public SqlDataReader GetHelp()
    {
        // A fresh SQLHelper per call means no state is shared between calls on the same wan_Help
        // object.
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr=null;
        try
        {
            dp.RunProc("Pr_GetHelp", out dr);
        }
        catch (SqlException ee)
        {

            // Only SqlException is wrapped here; any other exception type from RunProc leaves the
            // method unchanged.
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public SqlDataReader GetHelpTop5()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetHelpTop5", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public int AddHelp(int nUserID, string sHelpTitle, string sHelpBody,int nToWho)
    {
        SQLHelper dp = new SQLHelper();
       
        // The parameter names must match those declared by Pr_AddHelp; the same applies to every
        // parameter array in this class.
        SqlParameter[] parameters =
		{	

			dp.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID),
            dp.CreateInParam("@HelpTitle", SqlDbType.VarChar, 200, sHelpTitle),
            dp.CreateInParam("@HelpBody", SqlDbType.VarChar, 6000, sHelpBody),
            dp.CreateInParam("@ToWho", SqlDbType.Int, 4, nToWho)
		};
        int nIdentity;
        try
        {
            // The int from RunProc is passed back unchanged; this method does no checking of it.
            nIdentity = dp.RunProc("Pr_AddHelp", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }
        return nIdentity;
    }
    public SqlDataReader GetHelpManage()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetHelpManage", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    public void DeleteHelp(int nHelpID)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@HelpID", SqlDbType.Int, 4, nHelpID)
		};
        try
        {
            dp.RunProc("Pr_DeleteHelp", parameters);
        }
        catch (Exception ee)
        {
            // The error text is handed to CreateErrorMsg before rethrowing, so the caller still
            // gets the exception.
            SQLHelper.CreateErrorMsg(ee.Message);
            throw new Exception(ee.Message, ee);
        }
    }
    
    /// <summary>
    /// 修改帮助
    /// </summary>
    /// <param name="nHelpID"></param>
    /// <param name="sHelpTitle"></param>
    /// <param name="sHelpBody"></param>
    /// <returns></returns>
    public int UpdateHelp(int nHelpID, string sHelpTitle, string sHelpBody)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@HelpID", SqlDbType.Int, 4,nHelpID),
            dp.CreateInParam("@HelpTitle", SqlDbType.VarChar,100,sHelpTitle),
            dp.CreateInParam("@HelpBody",SqlDbType.VarChar,6000,sHelpBody)
		};
        int nIdentity;
        try
        {
            nIdentity = dp.RunProc("Pr_UpDateHelp", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }

    public SqlDataReader GetHelpByID(int nHelpID)
    {
           SQLHelper dp = new SQLHelper();
        SqlDataReader dr=null;
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@HelpID", SqlDbType.Int, 4, nHelpID)
		};
        try
        {
            // The overload with parameters and an out reader is used, and dr stays null if RunProc
            // throws before assigning it.
            dp.RunProc("Pr_GetHelpByID", parameters,out dr);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    public SqlDataReader GetMoveMent()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetMoveMent", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public void DeleteMoveMent(int nMoveMentID)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@MoveMentID", SqlDbType.Int, 4, nMoveMentID)
		};
        try
        {
            dp.RunProc("Pr_DeleteMoveMent", parameters);
        }
        catch (Exception ee)
        {
            // As in DeleteHelp, the message goes to CreateErrorMsg and is then rethrown wrapped.
            SQLHelper.CreateErrorMsg(ee.Message);
            throw new Exception(ee.Message, ee);
        }
    }
    /// <summary>
    /// 修改动态
    /// </summary>
    /// <param name="nMoveMentID"></param>
    /// <param name="sMoveMentTitle"></param>
    /// <param name="sMoveMentBody"></param>
    /// <returns></returns>
    public int UpdateMoveMent(int nMoveMentID, string sMoveMentTitle, string sMoveMentBody,int nUserID)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@MoveMentID", SqlDbType.Int, 4,nMoveMentID),
            dp.CreateInParam("@MoveMentTitle", SqlDbType.VarChar,100,sMoveMentTitle),
            dp.CreateInParam("@MoveMentBody",SqlDbType.Text,60000,sMoveMentBody),
            dp.CreateInParam("@UserID",SqlDbType.Int,4,nUserID)
		};
        int nIdentity;
        try
        {
            nIdentity = dp.RunProc("Pr_UpDateMoveMent", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }

    public SqlDataReader GetMoveMentByID(int nMoveMentID)
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@MoveMentID", SqlDbType.Int, 4, nMoveMentID)
		};
        try
        {
            dp.RunProc("Pr_GetMoveMentByID", parameters, out dr);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public int AddMoveMent(string sMoveMentTitle, string sMoveMentBody, int nUserID)
    {
        SQLHelper dp = new SQLHelper();

        SqlParameter[] parameters =
		{	
            dp.CreateInParam("@MoveMentTitle", SqlDbType.VarChar, 100, sMoveMentTitle),
            dp.CreateInParam("@MoveMentBody", SqlDbType.Text, 60000, sMoveMentBody),
            dp.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
		};
        int nIdentity;
        try
        {
            // Any exception, SQL or not, is wrapped, because this catch is for Exception rather
            // than SqlException.
            nIdentity = dp.RunProc("Pr_AddMoveMent", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }
        return nIdentity;
    }
}
