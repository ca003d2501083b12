/*
 * Admin page for editing the payment bank records shown in grvPayMent. Page_Load requires the
 * admin check and role 1009, then binds the grid only on the first request. A grid "edit" command
 * loads a record into the text boxes and keeps its ID in nPayMent. btnEdit_Click then saves the
 * name and detail, can replace the record's picture with a new upload, and resets nPayMent to -1.
 * The other grid commands flip a row's IsDefault or IsDisabled flag and rebind.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using System.IO;

public partial class Admin_PayMentManage : System.Web.UI.Page
{
    // 正在编辑的记录ID，随页面的ViewState往返，每个管理员各自一份
    private int nPayMent { get { return ViewState["nPayMent"] == null ? -1 : (int)ViewState["nPayMent"]; } set { ViewState["nPayMent"] = value; } }

    #region 页面加载
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }

        AdminSite adm = new AdminSite();
        if (!adm.AdminRole(1009))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!Page.IsPostBack)
        {
            BindPayMent();
        }
    }
    #endregion

    #region 绑定带练吧银行
    /// <summary>
    /// The grid is bound straight to a SqlDataReader, and DataBind reads it to the end, so the
    /// reader can be closed right after.
    /// </summary>
    private void BindPayMent()
    {
        //begin绑定带练吧列表
        wan_Join item = new wan_Join();
        SqlDataReader sdr = item.GetPayMent();
        grvPayMent.DataSource = sdr;
        grvPayMent.DataBind();
        sdr.Close();
        //end绑定带练吧列表

    }
    #endregion

    #region 带练吧银行修改
    protected void btnEdit_Click(object sender, EventArgs e)
    {
        // -1 means no row has been picked through the grid's edit command, so the button does
        // nothing.
        if (nPayMent != -1)
        {
            if (txtPayMentName.Text == "")
            {
                Response.Write("<script>alert('银行名称不能为空！');</script>");
                return;
            }
            if (UpPhoto.HasFile)
            {
                bool bPhoto = false;
                // GetExtension keeps the dot and the result is lowercased, so "Logo.PNG" gives
                // ".png" and passes, while a name with no extension gives "" and is rejected.
                // Passing this check also means UpLoadPicture finds a dot in the name.
                string fileExtension = System.IO.Path.GetExtension(UpPhoto.FileName).ToLower();
                string[] str ={ ".gif", ".jpg", ".png", ".bmp" };
                for (int j = 0; j < str.Length; j++)
                {
                    if (fileExtension == str[j].ToLower())
                    {
                        bPhoto = true;
                    }
                }
                if (!bPhoto)
                {
                    Response.Write("<script>alert('只能上传图片文件！');</script>");
                    return;
                }
            }
            

            if (UpPhoto.HasFile)
            {
                //begin老头像
                string sOthPath = "";
                wan_Join item = new wan_Join();
                try
                {
                    // The stored Url is appended to the mapped application root, matching the
                    // "\Picture\..." form that UpLoadPicture returns. If the row is missing or the
                    // file is gone, nothing is deleted.
                    SqlDataReader sdrPhoto = item.GetPayMentByID(nPayMent);
                    if (sdrPhoto.Read())
                    {
                        sOthPath = sdrPhoto["Url"].ToString();
                    }
                    sdrPhoto.Close();
                    //如果文件是存在的，则删除它
                    if (File.Exists(Server.MapPath(Request.ApplicationPath) + sOthPath))
                    {
                        File.Delete(Server.MapPath(Request.ApplicationPath) + sOthPath);
                    }
                    // UpLoadPicture saves the new file first, and the relative path it returns
                    // goes to the update along with the ID, name and detail.
                    item.UpDatePayMentPicture(UpLoadPicture(), nPayMent, txtPayMentName.Text,txtPayMentDetail.Text);
                    //end老头像
                    nPayMent = -1;
                    //端绑定带练吧列表
                    BindPayMent();
                    //end绑定带练吧列表
                    txtPayMentDetail.Text = "";
                    txtPayMentName.Text = "";
                    Response.Write("<script>alert('数据修改成功！');</script>");
                }
                catch (Exception ex)
                {
                    // This rethrows with the same message, so a failure while reading, deleting,
                    // saving or updating appears as an error rather than an alert.
                    throw new Exception(ex.Message, ex);
                }
            }
            else
            {
                // With no new file, the overload without a path updates only the name and detail.
                wan_Join item = new wan_Join();
                item.UpDatePayMentPicture(nPayMent, txtPayMentName.Text, txtPayMentDetail.Text);
                nPayMent = -1;
                //端绑定带练吧列表
                BindPayMent();
                //end绑定带练吧列表
                txtPayMentName.Text = "";
                txtPayMentDetail.Text = "";
                Response.Write("<script>alert('数据修改成功！');</script>");
            }
        }

    }
    #endregion

    #region 代练吧银行点击
    /// <summary>
    /// This stays empty on purpose. The "edit" command name also raises the grid's own editing
    /// event, and handling it here keeps that event from failing while the grid stays out of edit
    /// mode.
    /// </summary>
    protected void grvPayMent_RowEditing(object sender, GridViewEditEventArgs e)
    {



    }
    protected void grvPayMent_RowCommand(object sender, GridViewCommandEventArgs e)
    {
        wan_Join item = new wan_Join();
        // Command names are compared case-sensitively here. Each branch reads the row again, using
        // the ID passed as CommandArgument.
        if (e.CommandName == "edit")
        {
            //begin代练吧类型信息绑定
            SqlDataReader sdr = item.GetPayMentByID(int.Parse(e.CommandArgument.ToString()));
            if (sdr.Read())
            {
                // The ID is kept only when the row exists, so an ID with no row leaves nPayMent
                // unchanged.
                nPayMent = int.Parse(e.CommandArgument.ToString());
                txtPayMentName.Text = sdr["PayMentName"].ToString();
                txtPayMentDetail.Text = sdr["PayMentDetail"].ToString();
            }
            sdr.Close();
            //end带练吧类型信息绑定
        }
        //设置点击后的默认
        if (e.CommandName == "IsDefault")
        {
            SqlDataReader sdr = item.GetPayMentByID(int.Parse(e.CommandArgument.ToString()));
            if (sdr.Read())
            {
                // This toggles 0 to 1 and 1 to 0. Any other stored value leaves the row as it is
                // and skips the rebind.
                if (sdr["IsDefault"].ToString() == "0")
                {
                    item.UpDatePayMentIsDefault(int.Parse(e.CommandArgument.ToString()), 1);
                    BindPayMent();
                }
                else if (sdr["IsDefault"].ToString() == "1")
                {
                    item.UpDatePayMentIsDefault(int.Parse(e.CommandArgument.ToString()), 0);
                    BindPayMent();
                }
            }
            sdr.Close();

        }
        //设置点击后的删除
        if (e.CommandName == "IsDisabled")
        {
            // IsDisabled uses the same toggle: a row reading 0 becomes 1, and 1 becomes 0.
            SqlDataReader sdr = item.GetPayMentByID(int.Parse(e.CommandArgument.ToString()));
            if (sdr.Read())
            {
                if (sdr["IsDisabled"].ToString() == "0")
                {
                    item.UpDatePayMentIsDisabled(int.Parse(e.CommandArgument.ToString()), 1);
                    BindPayMent();
                }
                else if (sdr["IsDisabled"].ToString() == "1")
                {
                    item.UpDatePayMentIsDisabled(int.Parse(e.CommandArgument.ToString()), 0);
                    BindPayMent();
                }
            }
            sdr.Close();
        }

    }
    protected void grvPayMent_RowDataBound(object sender, GridViewRowEventArgs e)
    {
    }
    #endregion

    #region 上传头像文件方法
    /// <summary>
    /// Builds a new file name from the current time fields, a random number and the upload's
    /// extension. It saves the file under the Picture folder of the application root and returns
    /// the path relative to that root.
    /// </summary>
    private string UpLoadPicture()
    {
        string sPath = System.IO.Path.GetFileName(UpPhoto.PostedFile.FileName);
        // The fields are joined without padding, in the order year, month, day, hour, second,
        // minute, millisecond. So month 1 day 12 and month 11 day 2 both give "112"; the random
        // suffix lowers the chance that two uploads share a name.
        string sDirectorName = System.DateTime.Now.Year.ToString() + System.DateTime.Now.Month.ToString() + System.DateTime.Now.Day.ToString() + System.DateTime.Now.Hour.ToString() +
        System.DateTime.Now.Second.ToString() + System.DateTime.Now.Minute.ToString() + System.DateTime.Now.Millisecond.ToString();
        // The extension is taken from the first dot, so "a.b.jpg" keeps ".b.jpg". The result looks
        // like "\" + time digits + random digits + extension.
        sPath = "\\" + sDirectorName + GetRandomint() + sPath.Substring(sPath.IndexOf("."), sPath.Length - sPath.IndexOf("."));
        string sFullPath = Server.MapPath(Request.ApplicationPath) + "\\Picture" + sPath;
        try
        {
            UpPhoto.PostedFile.SaveAs(sFullPath);
            return "\\Picture" + sPath;
        }
        catch (Exception ex)
        {
            throw new Exception(ex.Message, ex);
        }
    }
    //生成随机数
    private string GetRandomint()
    {
        // Next(10000) gives a number from 0 to 9999, appended without padding.
        Random rnd = new Random();
        return rnd.Next(10000).ToString();
    }
    #endregion
}
