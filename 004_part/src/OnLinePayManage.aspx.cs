using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_OnLinePayManage : System.Web.UI.Page
{
    private static int nOnlinePayID = -1;

    /// <summary>
    /// /PageLoad
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        if (User.admin_NoTop(false))
        {
            return; //判断是否登陆
        }
        AdminSite Admin = new AdminSite();
        if (!Admin.AdminRole(1008))
        {
            Response.Redirect("Error.aspx");
            return;
        }
    }
}
