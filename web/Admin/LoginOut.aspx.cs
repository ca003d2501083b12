/*
 * Ends the admin session: if the session holds a UserID, that user's logout is recorded and the
 * key is removed, and the request is then always redirected to Login.aspx.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_LoginOut : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Session["UserID"] != null)
        {
            if (Session["UserID"].ToString() != "" && Session["UserID"] != null)
            {
                // The ID has to be read here, before Session.Remove below, because UpDateLoginOut
                // needs it.
                int id = int.Parse(Session["UserID"].ToString());
                Users users = new Users();
                users.UpDateLoginOut(id);
            }

            Session.Remove("UserID");
        }
        Response.Redirect("Login.aspx");
    }
}
