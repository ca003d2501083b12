/*
 * Admin page that checks permissions, loads the stored text from wan_Agree.GetAgreeForth into the
 * editBody editor on first request, and writes edits back through UpdateAgreeForth when Save is
 * clicked.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_Addgg : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        //首先检查模块权限
        UserSite UserSite = new UserSite();
        // When admin_NoTop returns true, loading stops here and the editor is left unfilled.
        if (UserSite.admin_NoTop(false))
        {
            return;
        }
        AdminSite auth = new AdminSite();
        if (!auth.AdminRole(1002))
        {
            Response.Redirect("Error.aspx");
            return;
        }
        // Filling only on the first request keeps a postback from overwriting the user's edits
        // before btnSave_Click reads editBody.Text.
        if (!Page.IsPostBack)
        {
            wan_Agree objAgree = new wan_Agree();
            SqlDataReader dr = objAgree.GetAgreeForth();
            // Only the first row is used; with no row the editor stays empty.
            if (dr.Read())
            {
                editBody.Text = dr["AgreeBody"].ToString();
            }
            dr.Close();
        }
    }

    protected void btnSave_Click(object sender, EventArgs e)
    {
        //编辑
        wan_Agree objAgree = new wan_Agree();
        // Any exception from the update is caught, and a failure alert is written instead of an
        // error page.
        try
        {
            objAgree.UpdateAgreeForth(editBody.Text);
            Response.Write("<script>alert('广告服务内容更新成功');</script>");
        }
        catch (Exception)
        {
            Response.Write("<script>alert('广告服务内容更新失败');</script>");
        }
    }

   
}
