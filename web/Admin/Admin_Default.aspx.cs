/*
 * Admin start page whose load calls admin_NoTop(true) and does nothing with the result; shuchu
 * writes either the session's UserID or a redirect script when that value is missing or empty.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_Admin_Default : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSql = new UserSite();
        if (UserSql.admin_NoTop(true) == true)
        {
        }
    }
    public void shuchu()
    {
        if (Session["UserID"] == null || Session["UserID"].ToString() == "")
        {
            Response.Write("<SCRIPT LANGUAGE='JAVASCRIPT'>");
            // The redirect to Admin_Default.aspx runs only when this page is the top window, not
            // when it is inside a frame.
            Response.Write("if (top.location == self.location) {");
            Response.Write("top.location='Admin_Default.aspx';}");
            Response.Write("</SCRIPT>");
        }
        else
        {
            Response.Write(Session["UserID"].ToString());
        }
    }
}
