/*
 * Admin page that adds a notice. The button handler passes the session user's ID, the title and
 * the body to wan_Notice.AddNotice, then clears both fields and shows a browser alert for success
 * or failure.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_AddNoticeX : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {

        }
    }
    protected void btnAddNotice_Click(object sender, EventArgs e)
    {
        wan_Notice objNotice = new wan_Notice();
        try
        {
            // If Session["UserID"] is missing or not numeric, this line throws and the catch shows
            // the failure alert; the fields are cleared only after the insert returns.
            objNotice.AddNotice(int.Parse(Session["UserID"].ToString()), txtNoticeTitle.Text, editNoticeBody.Text);
            txtNoticeTitle.Text = "";
            editNoticeBody.Text = "";
            Response.Write("<script>alert('数据添加成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('数据添加失败！');</script>");
        }
    }
}
