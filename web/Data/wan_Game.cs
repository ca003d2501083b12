/*
 * Reads and changes games, practices and their links through stored procedures called via
 * SQLHelper. Lookups return the SqlDataReader from RunProc for the caller to read and close, and
 * wrap only SqlException. AddGame and UpDateGame return RunProc's int and wrap any exception.
 * DeleteGame also passes the message to SQLHelper.CreateErrorMsg before rethrowing. Practices can
 * be fetched all at once, by id, by game, or by a combination of game, address and name.
 * GetPGameByID reads by the same practice id that Users.AddPGame sends.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public class wan_Game
{
    public wan_Game()
    { }

    #region GetGame

    /// <summary>
    /// 获取游戏
    /// </summary>
    public SqlDataReader GetGame()
    {
        // Parameterless. Exceptions other than SqlException leave this method unwrapped.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetGame", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region GetPractice

    /// <summary>
    /// 获取实践区
    /// </summary>
    public SqlDataReader GetPractice()
    {
        // Lists practices through Pr_GetPractice. The caller closes the returned reader.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetPractice", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// 获取实践区
    /// </summary>
    public SqlDataReader GetPracticeByID(int nPracticeID)
    {
        // Practice lookup by a single id, wrapping only SqlException.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@PracticeID", SqlDbType.Int, 4, nPracticeID)};
        try
        {
            sqlHelper.RunProc("Pr_GetPracticeByID", parameters, out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// GetPracticeByOther
    /// </summary>
    public SqlDataReader GetPracticeByOther(int nGameID,int nAddressID,string sPracticeName)
    {
        // All three filters are always sent. How a zero id or an empty name is treated is decided
        // inside Pr_GetPracticeByOther, not here.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID),
                                   sqlHelper.CreateInParam("@AddressID", SqlDbType.Int, 4, nAddressID),
                                   sqlHelper.CreateInParam("@PracticeName", SqlDbType.VarChar, 100, sPracticeName)};
        try
        {
            sqlHelper.RunProc("Pr_GetPracticeByOther", parameters, out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    /// <summary>
    /// GetPracticeByGameID
    /// </summary>
    public SqlDataReader GetPracticeByGameID(int nGameID)
    {
        // Lists practices for one game id through Pr_GetPracticeByGameID.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID)
                                  };
        try
        {
            sqlHelper.RunProc("Pr_GetPracticeByGameID", parameters, out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region DeleteGame

    /// <summary>
    /// DeleteGame
    /// </summary>
    /// <param name="nGameID"></param>
    public void DeleteGame(int nGameID)
    {
        // There is no return value. Failures are passed to SQLHelper.CreateErrorMsg and then
        // rethrown wrapped.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                        sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID)
                                       };
        try
        {
            sqlHelper.RunProc("Pr_DeleteGame", parameters);
        }
        catch (Exception ex)
        {
            SQLHelper.CreateErrorMsg(ex.Message);
            throw new Exception(ex.Message, ex);
        }
    }
    #endregion

    #region UpdateGame

    /// <summary>
    /// UpDateGame
    /// </summary>
    /// <param name="nGameID"></param>
    /// <param name="sGameName"></param>
    /// <param name="nGameRank"></param>
    /// <returns></returns>
    ///
    public int UpDateGame(int nGameID, string sGameName, int nGameRank)
    {
        // Replaces both the name and the rank of the given game in one call, returning RunProc's
        // int.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID),
                                      sqlHelper.CreateInParam("@GameName", SqlDbType.VarChar, 100, sGameName),
                                      sqlHelper.CreateInParam("@GameRank", SqlDbType.Int, 4, nGameRank)
                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateGame", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;

    }

    /// <summary>
    /// GetGameByID
    /// </summary>
    public SqlDataReader GetGameByID(int nGameID)
    {
        // Reads a single game by id; UpDateGame writes the same record.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameID", SqlDbType.Int, 4, nGameID)};
        try
        {
            sqlHelper.RunProc("Pr_GetGameByID", parameters, out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region AddGame

    /// <summary>
    /// AddGame
    /// </summary>
    /// <returns></returns>
    public int AddGame(string sGameName, int nGameRank)
    {
        // No id is passed, so Pr_AddGame receives only the name and the rank.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@GameName", SqlDbType.VarChar, 100, sGameName),
                                      sqlHelper.CreateInParam("@GameRank", SqlDbType.Int, 4, nGameRank)

                                       };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_AddGame", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion

    #region GetPGameByID

    /// <summary>
    /// GetPGameByID
    /// </summary>
    public SqlDataReader GetPGameByID(int nPracticeID)
    {
        // Looks up by practice id through Pr_GetPGameByID. Only SqlException is wrapped.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@PracticeID", SqlDbType.Int, 4, nPracticeID)
                                  };
        try
        {
            sqlHelper.RunProc("Pr_GetPGameByID", parameters, out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion
}
