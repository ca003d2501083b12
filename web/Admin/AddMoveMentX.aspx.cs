/*
 * Lets an admin add an entry. An empty title is refused with an alert; otherwise
 * wan_Help.AddMoveMent stores the title, the body and the session's user ID, the inputs are
 * cleared, and a script alert reports success or failure.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_AddMoveMentX : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return;
        }
    }
    protected void btnAddHelp_Click(object sender, EventArgs e)
    {
        if (txtMoveMentTitle.Text == "")
        {
            Response.Write("<script>alert('标题不能为空！');</script>");
            return;
        }
        // Any exception lands in the catch and shows the failure alert instead of an error page,
        // including a missing Session["UserID"] or a value that int.Parse cannot read.
        try
        {
            wan_Help item = new wan_Help();
            item.AddMoveMent(txtMoveMentTitle.Text,editMoveMentBody.Text,int.Parse(Session["UserID"].ToString()));
            txtMoveMentTitle.Text = "";
            editMoveMentBody.Text="";
            Response.Write("<script>alert('数据添加成功！');</script>");
        }
        catch
        {
            Response.Write("<script>alert('数据添加失败！');</script>");
        } 
    }
}
