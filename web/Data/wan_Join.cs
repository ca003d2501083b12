/*
 * Wraps the stored procedures for join entries, online payment settings, payment tools, addresses
 * and banks. Every method except GetMoney builds a new SQLHelper, passes typed input parameters,
 * and either hands back the reader RunProc produces or returns the int RunProc gives. Nothing is
 * kept between calls, so the methods can be called in any order. Failures are rethrown as a plain
 * Exception that keeps the original message and holds the original exception as InnerException.
 */
using System;
using System.Data.SqlClient;
using System.Data;

/// <summary>
/// Summary description for wan_Join
/// </summary>
public class wan_Join
{
    /// <summary>
    /// The class has no fields, so the constructor has nothing to set up and one instance is as
    /// good as another.
    /// </summary>
    public wan_Join()
    {
    }


    public SqlDataReader GetJoin()
    {
        // A fresh helper is made for each call, so no helper or connection is shared between
        // methods.
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            // Returns an open reader; the caller must close it to release its connection.
            dp.RunProc("Pr_GetJoin", out dr);
        }
        catch (SqlException ee)
        {

            // Only SqlException is wrapped here, and any other exception from RunProc propagates
            // with its own type. Code that catches SqlException from this method has to look at
            // InnerException, because the outer type is now Exception.
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    /// <summary>
    /// Sends the default flag as an int. Whether other rows are cleared depends on the procedure.
    /// </summary>
    public int UpDateOnlineIsDefault(int nOnlinePayID, int nIsDefault)
    {
        SQLHelper dp = new SQLHelper();
        // The parameter names must match the procedure's own names. Each ID is sent as a 4-byte
        // Int.
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@OnlinePayID", SqlDbType.Int, 4, nOnlinePayID),
            dp.CreateInParam("@IsDefault",SqlDbType.Int,4,nIsDefault)
		};
        int nIdentity;
        try
        {
            // The int comes straight from RunProc and is returned unchanged. Its meaning is set by
            // SQLHelper and the procedure, not here.
            nIdentity = dp.RunProc("Pr_UpDateOnlineIsDefault", parameters);
        }
        catch (Exception ee)
        {
            // Unlike the reader getters, this catches every exception type, so any failure reaches
            // the caller as a plain Exception.
            throw new Exception(ee.Message, ee);
        }

        // The catch always throws, so this return is reached only after RunProc has assigned
        // nIdentity.
        return nIdentity;
    }

    public SqlDataReader GetOnlinePay()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetOnlinePay", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public SqlDataReader GetOnlinePayByID(int nOnlinePayID)
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@OnlinePayID", SqlDbType.Int, 4, nOnlinePayID)
		};
        try
        {
            // The ID lookups use the RunProc overload that takes both the parameter array and the
            // out reader.
            dp.RunProc("Pr_GetOnlinePayByID", parameters, out dr);
        }
        catch (SqlException ee)
        {
           
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    /// <summary>
    /// OnlineKey and OnlineAccount are sent as VarChar 255; longer values are truncated or rejected
    /// by the server.
    /// </summary>
    public int UpDateOnPay(int nOnlinePayID, string sOnlineIntro, string sOnlineAccount, string sOnlineKey)
    {
        SQLHelper dp = new SQLHelper();
        // @OnlineIntro allows up to 1000 characters, while the account and key allow 255.
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@OnlinePayID", SqlDbType.Int, 4, nOnlinePayID),
            dp.CreateInParam("@OnlineIntro",SqlDbType.VarChar,1000,sOnlineIntro),
            dp.CreateInParam("@OnlineAccount",SqlDbType.VarChar,255,sOnlineAccount),
            dp.CreateInParam("@OnlineKey",SqlDbType.VarChar,255,sOnlineKey)
		};
        int nIdentity;
        try
        {
            nIdentity = dp.RunProc("Pr_UpDateOnPay", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }

    public SqlDataReader GetPayMent()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetPayMent", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    public SqlDataReader GetAddress()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetAddress", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    public SqlDataReader GetBank()
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            dp.RunProc("Pr_GetBank", out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    public SqlDataReader GetPayMentByID(int nPayMentID)
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@PayMentID", SqlDbType.Int, 4, nPayMentID)
		};
        try
        {
            // This lookup catches Exception rather than SqlException, so it wraps every failure,
            // unlike GetJoinByID and GetOnlinePayByID.
            dp.RunProc("Pr_GetPayMentByID", parameters, out dr);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }
        return dr;
    }

    /// <summary>
    /// 更新支付工具
    /// </summary>
    /// <param name="sUrl"></param>
    /// <param name="nPayMentID"></param>
    /// <param name="sPayMentName"></param>
    /// <param name="sPayMentDetail"></param>
    /// <returns></returns>
    public int UpDatePayMentPicture(string sUrl, int nPayMentID, string sPayMentName, string sPayMentDetail)
    {
        SQLHelper dp = new SQLHelper();
        // This overload sends @Url and calls Pr_UpDatePayMentPicture. The overload below omits
        // @Url and calls a different procedure, so the choice of overload decides which procedure
        // runs.
        SqlParameter[] parameters =
		{	
            dp.CreateInParam("@Url",SqlDbType.VarChar,255,sUrl),
			dp.CreateInParam("@PayMentID", SqlDbType.Int, 4, nPayMentID),
            dp.CreateInParam("@PayMentName",SqlDbType.VarChar,200,sPayMentName),
            dp.CreateInParam("@PayMentDetail",SqlDbType.Text,200,sPayMentDetail)
		};
        int nIdentity;
        try
        {
            nIdentity = dp.RunProc("Pr_UpDatePayMentPicture", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }
    public int UpDatePayMentPicture(int nPayMentID, string sPayMentName, string sPayMentDetail)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@PayMentID", SqlDbType.Int, 4, nPayMentID),
            dp.CreateInParam("@PayMentName",SqlDbType.VarChar,200,sPayMentName),
            dp.CreateInParam("@PayMentDetail",SqlDbType.Text,200,sPayMentDetail)
		};
        int nIdentity;
        try
        {
            nIdentity = dp.RunProc("Pr_UpDatePayMentPicture1", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }

    /// <summary>
    /// IsDefault and IsDisabled are plain ints that pass through to the procedures unchecked.
    /// </summary>
    public int UpDatePayMentIsDefault(int nPayMentID,int nIsDefault)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@PayMentID", SqlDbType.Int, 4, nPayMentID),
            dp.CreateInParam("@IsDefault",SqlDbType.Int,4,nIsDefault)
		};
        int nIdentity;
        try
        {
            // The ID and flag go through as given. Any rule about how many payments can be default
            // belongs to the procedure.
            nIdentity = dp.RunProc("Pr_UpDatePayMentIsDefault", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }
    public int UpDatePayMentIsDisabled(int nPayMentID, int nIsDisabled)
    {
        SQLHelper dp = new SQLHelper();
        SqlParameter[] parameters =
		{	
			dp.CreateInParam("@PayMentID", SqlDbType.Int, 4, nPayMentID),
            dp.CreateInParam("@IsDisabled",SqlDbType.Int,4,nIsDisabled)
		};
        int nIdentity;
        try
        {
            // As with the default flag, any value is passed on to the procedure unchecked.
            nIdentity = dp.RunProc("Pr_UpDatePayMentIsDisabled", parameters);
        }
        catch (Exception ee)
        {
            throw new Exception(ee.Message, ee);
        }

        return nIdentity;
    }

    public SqlDataReader GetJoinByID(int nJoinID)
    {
        SQLHelper dp = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters =
		{
			dp.CreateInParam("@JoinID", SqlDbType.Int, 4, nJoinID)
		};
        try
        {
            // Like the other getters, this returns an open reader that the caller must close. An
            // ID that matches no row is left to the procedure and the reader to handle.
            dp.RunProc("Pr_GetJoinByID", parameters, out dr);
        }
        catch (SqlException ee)
        {

            throw new Exception(ee.Message, ee);
        }
        return dr;
    }
    /// <summary>
    /// Opens its own connection rather than going through SQLHelper. CloseConnection means closing
    /// the returned reader also closes that connection, so the caller must close the reader.
    /// </summary>
    public SqlDataReader GetMoney()
    {
        // Reads the SQLCONNECTIONSTRING entry, the same key AdminSite uses. If that entry is
        // missing, the indexer returns null and .ConnectionString throws.
        SqlConnection conn = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString);
        conn.Open();
        // Lists only rows with IsDisabled=1 and returns name, detail and Url in that order.
        string sql = "SELECT PayMentName,PayMentDetail,Url FROM wan_PayMent WHERE IsDisabled=1";
        SqlCommand cmd = new SqlCommand(sql, conn);
        // Columns come back as PayMentName, PayMentDetail, Url, so callers that read by position
        // depend on this order.
        return cmd.ExecuteReader(CommandBehavior.CloseConnection);



    }
}
