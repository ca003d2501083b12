/*
 * Left-frame page for a signed-in admin that shows the session user name, a role name looked up
 * from the session RoleID, and a red message count linking to ly.aspx in the right frame.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
public partial class Admin_Admin_Left : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        // The labels are filled on the first load only.
        if (!Page.IsPostBack)
        {
            AdminSite Admin = new AdminSite();
            xname.Text = Session["UserName"].ToString();
            xclass.Text = Admin.GetQuanName(Session["RoleID"].ToString());
            xmassage.Text = "<a href=\'ly.aspx\' target=\'right\'><span style=\'color:red\'>" + Admin.GetMassageNo(Session["UserID"].ToString()) + "</span> 条</a>";
        }
    }
}
