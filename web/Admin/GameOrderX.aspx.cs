/*
 * Admin page that edits one agreement text. On load it stops if admin_NoTop returns true, and it
 * redirects to Error.aspx unless AdminRole(1011) passes. On the first request it fills the editor
 * from GetAgreeThird. The save button writes the editor text and the session user name through
 * UpdateAgreeThird, then alerts the outcome.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_GameOrderX : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSite_ID = new UserSite();
        if (UserSite_ID.admin_NoTop(false))
        {
            return;
        }

        AdminSite Admin_SQL = new AdminSite();
        if (!Admin_SQL.AdminRole(1011))
        {
            Response.Redirect("Error.aspx");
            return;
        }

        // The editor is filled only on the first request, so text posted back by the user is not
        // overwritten before btnSave_Click reads it.
        if (!Page.IsPostBack)
        {
            BindAgree();
        }
    }

    private void BindAgree()
    {
        wan_Agree objAgree = new wan_Agree();                   
        System.Data.SqlClient.SqlDataReader reader = objAgree.GetAgreeThird();
        // Only the first row is read, and the editor keeps its text when no row comes back.
        if (reader.Read())
        {
            editAgreeBody.Text = reader["AgreeBody"].ToString();
        }
        reader.Close();
    }

    protected void btnSave_Click(object sender, EventArgs e)
    {
        wan_Agree objAgree = new wan_Agree();
        try
        {            
            objAgree.UpdateAgreeThird(editAgreeBody.Text,Session["UserName"].ToString());
            Response.Write("<script>alert('修改数据成功！');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('修改数据失败！');</script>");
        }
    }
}
