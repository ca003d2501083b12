/*
 * Wraps the user, administrator, practice and customer-service stored procedures with one method
 * each. Most methods build a SqlParameter array through a new SQLHelper, call RunProc, and rethrow
 * caught failures as a plain Exception with the same message and the original as InnerException.
 * Readers are handed to the caller straight from RunProc's out parameter, so the caller is left to
 * close them. Non-query methods return RunProc's int unchanged. CheckUserName instead queries the
 * wan_Users table over its own connection, and Encrypt hashes a string without touching the
 * database.
 */
using System;
using System.Data;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.Text;
using System.Security.Cryptography;

public class Users
{
    public Users()
    { }

    /// <summary>
    /// 用md5加密字符串
    /// </summary>
    /// <param name="password"></param>
    /// <returns></returns>
    public string Encrypt(string password)
    {
        // Hashes the UTF-16LE bytes of the password with MD5 and returns BitConverter.ToString of
        // the 16-byte digest. That is uppercase hex pairs joined by hyphens, always 47 characters;
        // for example, bytes 0x0A,0xFF would read 0A-FF. Because the input bytes are UTF-16, the
        // result differs from an MD5 of the UTF-8 text, so stored values only match this method's
        // own output. A null password makes GetBytes throw.
        byte[] hashValue;
        HashAlgorithm mD5 = (HashAlgorithm)CryptoConfig.CreateFromName("MD5");
        UnicodeEncoding unicode = new UnicodeEncoding();
        byte[] messageBytes = unicode.GetBytes(password);
        hashValue = mD5.ComputeHash(messageBytes);
        return (BitConverter.ToString(hashValue));
    }

    #region 后台涉及的授权方法
    /// <summary>
    /// 获取UserLogin Name & Password
    /// </summary>
    /// <param name="sUserName" ></param>
    /// <param name="sPassword"></param>
    /// <returns></returns>
    public SqlDataReader GetUserLogin(string sUserName, string sPassword)
    {
        // Sends the name and password to Pr_GetUserLogin exactly as given, with no hashing here.
        // The password must already be in the form the procedure compares against. Encrypt's
        // 47-character result fits within the 255 size.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserName", SqlDbType.VarChar, 50, sUserName),
             sqlHelper.CreateInParam("@Password", SqlDbType.VarChar, 255, sPassword)};
        try
        {
            sqlHelper.RunProc("Pr_GetUserLogin", parameters, out dr);
        }
        catch (Exception ex)
        {
            // Wrapping changes the exception type, so a caller catching SqlException will not
            // match it. The original exception stays reachable through InnerException.
            throw new Exception(ex.Message, ex);
        }
        // The caller owns this reader and should close it once finished reading.
        return dr;
    }
    /// <summary>
    /// 获取AdminLogin Name & Password
    /// </summary>
    /// <param name="sUserName" ></param>
    /// <param name="sPassword"></param>
    /// <returns></returns>
    public SqlDataReader GetAdminLogin(string sUserName, string sPassword)
    {
        // Uses the same parameter layout as GetUserLogin but is checked by Pr_GetAdminLogin, so
        // admin accounts are looked up separately from ordinary users.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserName", SqlDbType.VarChar, 50, sUserName),
             sqlHelper.CreateInParam("@Password", SqlDbType.VarChar, 255, sPassword)};
        try
        {
            sqlHelper.RunProc("Pr_GetAdminLogin", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// 添加管理员登陆信息
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <param name="sIp"></param>
    /// <param name="nLoginTimes"></param>
    /// <returns></returns>
    public int AddAdminInfo(int nUserID, string sIp, int nLoginTimes)
    {
        // Records an admin login by sending the user id, the client address (size 200) and the
        // login count to Pr_AddAdminInfo. The int returned is whatever RunProc reports.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID),
                                   sqlHelper.CreateInParam("@Ip", SqlDbType.VarChar, 200, sIp),
                                   sqlHelper.CreateInParam("@LoginTimes", SqlDbType.Int, 4, nLoginTimes)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddAdminInfo", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    /// <summary>
    /// 修改管理员的最后访问时间
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <returns></returns>
    public int UpDateLoginOut(int nUserID)
    {
        // Only the user id is passed to Pr_UpDateLoginOut, so no time value comes from the web
        // server.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateLoginOut", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion

    #region Admin_Manage.aspx  GetAdmin Manage
    /// <summary>
    /// GetRole
    /// </summary>
    /// <returns></returns>
    public SqlDataReader GetRole()
    {
        // Takes no parameters and uses the RunProc overload that only yields a reader.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetRole", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// GetAdminManage
    /// </summary>
    /// <returns></returns>
    public SqlDataReader GetAdminManage()
    {
        // Same shape as GetRole, but reads through Pr_GetAdminManage.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAdminManage", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// DeleteUserAdmin
    /// </summary>
    /// <param name="nUserID"></param>
    public void DeleteUserAdmin(int nUserID)
    {
        // Returns nothing, so the caller learns of a failure only through the exception.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                        sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_DeleteUserAdmin", parameters);
        }
        catch (Exception ex)
        {
            // The message goes to SQLHelper.CreateErrorMsg before the wrap-and-rethrow. The add
            // and update methods in this class rethrow without that step.
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
    }
    /// <summary>
    /// Get Admin Count
    /// </summary>
    /// <returns></returns>
    public SqlDataReader GetAdminCount()
    {
        // Returns a reader rather than an int, so the caller reads the count out of it and closes
        // it.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAdminCount", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region checkUserName 注册用户名检测
    /// <summary>
    /// Returns true when at least one wan_Users row already has this name, so true means the name
    /// is taken and false means it is free.
    /// </summary>
    public static bool CheckUserName(string userName)
    {
        // Opens its own connection from the SQLCONNECTIONSTRING setting instead of going through
        // SQLHelper. If that entry is absent, the indexer yields null and reading ConnectionString
        // throws. The using block closes the connection on both return paths.
        using (SqlConnection objCon = new SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString))
        {
            objCon.Open();
            string sql = "select count(*) from wan_Users where UserName=@UserName";
            SqlCommand objCmd = new SqlCommand(sql, objCon);
            // A null name is sent as an empty string, because a parameter whose Value is null
            // counts as not supplied and the query would fail.
            objCmd.Parameters.AddWithValue("@UserName", userName ?? "");
            // ExecuteScalar returns the count as an object. For example, two matching rows give 2,
            // which exceeds 0, so the method returns true.
            int result = Convert.ToInt32(objCmd.ExecuteScalar());
            if (result > 0)
                return true;
            else
                return false;
        }
    }
    /// <summary>
    /// AddUsers
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <param name="sPracticeName" ></param>
    /// <param name="nAddressID" ></param>
    /// <param name="sPracticeSimple" ></param>
    /// <param name="sPracticeIntro" ></param>
    /// <param name="sPracticeRealName" ></param>
    /// <param name="sPracticeCardID" ></param>
    /// <param name="sPracticeQQ" ></param>
    /// <param name="sPracticePhone" ></param>
    /// <param name="sPracticeMobile" ></param>
    /// <param name="sPracticeEmail" ></param>
    /// <param name="nBankID" ></param>
    /// <param name="sPracticeBCardID" ></param>
    /// <returns></returns>	
    /// 
    public int AddUsers(int nUserID, string sPracticeName, int nAddressID, string sPracticeSimple, string sPracticeIntro, string sPracticeRealName, string sPracticeCardID, string sPracticeQQ, string sPracticePhone, string sPracticeMobile, string sPracticeEmail, int nBankID, string sPracticeBCardID)
    {
        // All thirteen values go to Pr_AddPractice in a single call. The intro is sent as Text
        // with size 16000, while the other strings are VarChar with sizes from 50 to 255.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID),
                                      sqlHelper.CreateInParam("@PracticeName", SqlDbType.VarChar, 100, sPracticeName),
                                      sqlHelper.CreateInParam("@AddressID", SqlDbType.Int, 4, nAddressID),
                                      sqlHelper.CreateInParam("@PracticeSimple", SqlDbType.VarChar, 50, sPracticeSimple),
                                      sqlHelper.CreateInParam("@PracticeIntro", SqlDbType.Text, 16000, sPracticeIntro),
                                      sqlHelper.CreateInParam("@PracticeRealName", SqlDbType.VarChar, 50, sPracticeRealName),
                                      sqlHelper.CreateInParam("@PracticeCardID", SqlDbType.VarChar, 100, sPracticeCardID),
                                      sqlHelper.CreateInParam("@PracticeQQ", SqlDbType.VarChar, 50, sPracticeQQ),
                                      sqlHelper.CreateInParam("@PracticePhone", SqlDbType.VarChar, 50, sPracticePhone),
                                      sqlHelper.CreateInParam("@PracticeMobile", SqlDbType.VarChar, 50, sPracticeMobile),
                                      sqlHelper.CreateInParam("@PracticeEmail", SqlDbType.VarChar, 255, sPracticeEmail),
                                      sqlHelper.CreateInParam("@BankID", SqlDbType.Int, 4, nBankID),
                                      sqlHelper.CreateInParam("@PracticeBCardID", SqlDbType.VarChar, 50, sPracticeBCardID)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddPractice", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    /// <summary>
    /// 添加用户名和密码
    /// </summary>
    /// <param name="sUserName"></param>
    /// <param name="sPassword"></param>
    /// <returns></returns>
    public int AddUser(string sUserName, string sPassword)
    {
        // Stores the name and password exactly as passed. Checking whether the name is taken is
        // the separate CheckUserName call, which this method does not make.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserName", SqlDbType.VarChar, 50, sUserName),
                                      sqlHelper.CreateInParam("@Password", SqlDbType.VarChar, 255, sPassword)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddUsers", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    /// <summary>
    /// GetUserID
    /// </summary>
    /// <param name="sUserName" ></param>
    /// <returns></returns>
    /// 
    public SqlDataReader GetUserID(string sUserName)
    {
        // Looks up by name through Pr_GetUserID, using the same 50 size for the name as the login
        // methods.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserName", SqlDbType.VarChar, 50, sUserName)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_GetUserID", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }


    /// <summary>
    /// Looks up by practice name with the same 100 size that AddUsers uses when sending the
    /// practice name.
    /// </summary>
    public SqlDataReader GetPracticeID(string sPracticeName)
    {
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@PracticeName", SqlDbType.VarChar, 100, sPracticeName)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_GetPracticeID", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// 关联实践区和游戏
    /// </summary>
    /// <param name="nGameID"></param>
    /// <param name="sGameName"></param>
    /// <param name="nPracticeID"></param>
    /// <returns></returns>
    public int AddPGame(int nGameID, string sGameName, int nPracticeID)
    {
        // Both the game id and the game name are passed to Pr_AddPGame along with the practice id.
        // The int returned is RunProc's result.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID),
                                      sqlHelper.CreateInParam("@GameName", SqlDbType.VarChar, 100, sGameName),
                                      sqlHelper.CreateInParam("@PracticeID", SqlDbType.Int, 4, nPracticeID)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddPGame", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    /// <summary>
    /// DeleteUsers
    /// </summary>
    /// <param name="nUserID"></param>
    public void DeleteUsers(int nUserID)
    {
        // Removes a user by id through Pr_DeleteUser. Like the other deletes, it reports failure
        // only by throwing, after CreateErrorMsg.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                        sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_DeleteUser", parameters);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
    }
    /// <summary>
    /// DeletePractice
    /// </summary>
    /// <param name="nPracticeID"></param>
    public void DeletePractice(int nPracticeID)
    {
        // Removes a practice by id through Pr_DeletePractice, with the same error handling as
        // DeleteUsers.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                        sqlHelper.CreateInParam("@PracticeID", SqlDbType.Int, 4, nPracticeID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_DeletePractice", parameters);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
    }
    #endregion

    #region 所有的客服QQ  GetCustomQQ
    /// <summary>
    /// A parameterless reader over Pr_GetCustomQQ. Only SqlException is wrapped; other exceptions
    /// pass through as they are.
    /// </summary>
    public SqlDataReader GetCustomQQ()
    {
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetCustomQQ", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region UserInfo
    /// <summary>
    /// 添加用户登陆信息
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <param name="sIp"></param>
    /// <param name="nLoginTimes"></param>
    /// <returns></returns>
    public int AddUsersInfo(int nUserID, string sIp, int nLoginTimes)
    {
        // Takes the same three values as AddAdminInfo and sends them to Pr_AddUsersInfo instead.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID),
                                   sqlHelper.CreateInParam("@Ip", SqlDbType.VarChar, 200, sIp),
                                   sqlHelper.CreateInParam("@LoginTimes", SqlDbType.VarChar, 4, nLoginTimes)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddUsersInfo", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion

    #region AddUsersLeave
    /// <summary>
    /// AddUsersLeave
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <returns></returns>
    public int AddUsersLeave(int nUserID)
    {
        // Sends only the user id to Pr_AddUsersLeave and returns RunProc's int.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddUsersLeave", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion

    #region GetUserLeaveByUserID
    /// <summary>
    /// GetUserLeaveByUserID
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <returns></returns>
    public SqlDataReader GetUserLeaveByUserID(int nUserID)
    {
        // Reads through Pr_GetUserLeaveByUserID. Unlike the parameterless readers, it wraps every
        // exception type, not just SqlException.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_GetUserLeaveByUserID", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region GetUserByUserID
    /// <summary>
    /// GetUserByUserID
    /// </summary>
    /// <param name="nUserID" ></param>
    /// <returns></returns>
    public SqlDataReader GetUserByUserID(int nUserID)
    {
        // Reads one user's data by id through Pr_GetUserByUserID. The caller closes the reader.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@UserID", SqlDbType.Int, 4, nUserID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_GetUserByUserID", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region GetCustomByID
    /// <summary>
    /// GetCustomByID
    /// </summary>
    /// <param name="nCustomID" ></param>
    /// <returns></returns>
    public SqlDataReader GetCustomByID(int nCustomID)
    {
        // Fetches a customer-service entry by id; UpDateCustom writes the same entry.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@CustomID", SqlDbType.Int, 4, nCustomID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_GetCustomByID", parameters, out dr);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region UpDateCustom
    /// <summary>
    /// UpDateCustom
    /// </summary>
    /// <param name="nCustomID"></param>
    /// <param name="sRealName"></param>
    /// <param name="sCustomQQ"></param>
    /// <returns></returns>
    /// 
    public int UpDateCustom(int nCustomID, string sRealName, string sCustomQQ)
    {
        // Overwrites the real name and QQ of the given entry through Pr_UpDateCustom. Both strings
        // are sent with a 50 size.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@CustomID", SqlDbType.Int, 4, nCustomID),
                                      sqlHelper.CreateInParam("@RealName", SqlDbType.VarChar, 50, sRealName),
                                      sqlHelper.CreateInParam("@CustomQQ", SqlDbType.VarChar, 50, sCustomQQ)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateCustom", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion
}
