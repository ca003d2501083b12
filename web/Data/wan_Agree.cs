/*
 * Reads and rewrites four agreement texts, each with its own pair of stored procedures:
 * Pr_GetAgree, Pr_GetAgreeSecond, Pr_GetAgreeThird and Pr_GetAgreeForth for reading, and matching
 * Pr_UpDate procedures for writing. Reads hand back an SqlDataReader that the caller must close,
 * and they wrap only SqlException. Updates wrap any exception and return RunProc's int. Every
 * update sends the body as one VarChar with size 6000, and only the third update also sends a
 * name.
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

public class wan_Agree
{
    public wan_Agree()
    { }

    #region GetAgreeOne
    /// <summary>
    /// GetAgreeOne
    /// </summary>
    public SqlDataReader GetAgree()
    {
        // No parameters are sent, so nothing from the caller selects what is read. Other exception
        // types than SqlException propagate unwrapped.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAgree", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region GetAgreeSecond
    /// <summary>
    /// GetAgreeSecond
    /// </summary>
    public SqlDataReader GetAgreeSecond()
    {
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAgreeSecond", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion

    #region GetUpdateAgree
    /// <summary>
    /// UpdateAgree
    /// </summary>
    /// <returns></returns>
    ///
    public int UpdateAgree(string sAgree)
    {
        // Replaces the first agreement's body. The 6000 size is the largest text these methods
        // pass.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@AgreeBody", SqlDbType.VarChar, 6000, sAgree)
                                      };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateAgree", parameters);
        }
        catch (Exception ex)
        {
            // Any failure, not only SqlException, is rewrapped with its message, and the original
            // is kept as InnerException.
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    /// <summary>
    /// UpdateAgreeSecond
    /// </summary>
    /// <returns></returns>
    ///
    public int UpdateAgreeSecond(string sAgree)
    {
        // Same as UpdateAgree, but writes through Pr_UpDateAgreeSecond.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@AgreeBody", SqlDbType.VarChar, 6000, sAgree)
                                    };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateAgreeSecond", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }

    #endregion

    #region GetAgreeThird
    /// <summary>
    /// GetAgreeThird
    /// </summary>
    public SqlDataReader GetAgreeThird()
    {
        // Reader for the third agreement; UpdateAgreeThird is the matching writer.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAgreeThird", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion
    #region GetAgreeForth
    /// <summary>
    /// GetAgreeForth
    /// </summary>
    public SqlDataReader GetAgreeForth()
    {
        // Reader for the fourth agreement, with the same SqlException-only wrapping as the others.
        SQLHelper sqlHelper = new SQLHelper();
        SqlDataReader dr = null;
        try
        {
            sqlHelper.RunProc("Pr_GetAgreeForth", out dr);
        }
        catch (SqlException ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return dr;
    }
    #endregion
    #region GetUpdateAgreeForth
    /// <summary>
    /// UpdateAgreeForth
    /// </summary>
    /// <returns></returns>
    ///
    public int UpdateAgreeForth(string sAgree)
    {
        // Writer for the fourth agreement, the counterpart of GetAgreeForth.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@AgreeBody", SqlDbType.VarChar, 6000, sAgree)
                                      };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateAgreeForth", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion
    #region GetUpdateAgreeThird
    /// <summary>
    /// UpdateAgreeThird
    /// </summary>
    /// <returns></returns>    
    public int UpdateAgreeThird(string sAgree, string sName)
    {
        // The only update here that takes a second value. A name of size 50 goes along with the
        // body to Pr_UpDateAgreeThird.
        SQLHelper sqlHelper = new SQLHelper();
        SqlParameter[] parameters ={
                                       sqlHelper.CreateInParam("@AgreeBody", SqlDbType.VarChar, 6000, sAgree),
                                      sqlHelper.CreateInParam("@Name",SqlDbType.VarChar,50,sName)
                                      };
        int result;
        try
        {
            result = sqlHelper.RunProc("Pr_UpDateAgreeThird", parameters);
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
        return result;
    }
    #endregion
}
