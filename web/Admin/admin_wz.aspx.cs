/*
 * Admin page with no load work beyond its checks: the login test via admin_NoTop, then a redirect
 * to Error.aspx for admins lacking right 1000.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;

public partial class Admin_admin_wz : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        AdminSite Admin = new AdminSite();
        if (!Admin.AdminRole(1000)) //管理员权限验证
        {
            Response.Redirect("Error.aspx");
        }
    }
}
