/*
 * Shows four record counts on the admin home page: wan_Users rows with State 1 or 2, wan_Users
 * rows with State 0, all wan_Business rows, and the wan_Business rows with ShengHe 0.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_Admin_main : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite us = new UserSite();
        // When admin_NoTop(false) returns true, the page stops without counting anything.
        // Otherwise the counts are queried only on the first load, not on postbacks.
        if (us.admin_NoTop(false))
        {
            return;
        }
        if (!Page.IsPostBack)
        {
            AdminSite admin_SQL = new AdminSite();
            Label1.Text = admin_SQL.GetDataCount("select UserID from wan_Users where State in (1,2)").ToString();
            Label2.Text = admin_SQL.GetDataCount("select UserID from wan_Users where State=0").ToString();
            Label3.Text = admin_SQL.GetDataCount("select BusinessID from wan_Business").ToString();
            Label4.Text = admin_SQL.GetDataCount("select BusinessID from wan_Business where ShengHe=0").ToString();
        }
    }
}
