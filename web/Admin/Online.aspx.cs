/*
 * Page whose only code calls admin_NoTop(false) on load; the returned value is not acted on.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_Online : System.Web.UI.Page//用户验证
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSql = new UserSite();
        if (UserSql.admin_NoTop(false) == true)
        {
        }
    }
}
