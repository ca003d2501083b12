/*
 * Admin page that stores a help entry from a title box, a body editor and a dropdown, then empties
 * the form and writes an alert script into the response.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_AddHelp : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite User = new UserSite();
        // When admin_NoTop(false) is true the load stops here; the page has no other load work
        // either way.
        if (User.admin_NoTop(false))
        {
            return;
        }
    }
    protected void btnAddHelp_Click(object sender, EventArgs e)
    {
        wan_Help HelpInfo = new wan_Help();
        // Only dropdown indexes 0 and 1 are saved, with the index passed as the last AddHelp
        // argument and the poster taken from the session UserID.
        if (dllTo.SelectedIndex == 0)
        {
            HelpInfo.AddHelp(int.Parse(Session["UserID"].ToString()), txtHelpTitle.Text, editHelpBody.Text, dllTo.SelectedIndex);
            txtHelpTitle.Text = "";
            editHelpBody.Text = "";
            Response.Write("<script>alert('数据添加成功！');</script>");
        }
        else if (dllTo.SelectedIndex == 1)
        {
            HelpInfo.AddHelp(int.Parse(Session["UserID"].ToString()), txtHelpTitle.Text, editHelpBody.Text, dllTo.SelectedIndex);
            dllTo.SelectedIndex = 0;
            txtHelpTitle.Text = "";
            editHelpBody.Text = "";
            Response.Write("<script>alert('数据添加成功！');</script>");
        }
        else
        {
            // Any other index saves nothing; the form is reset and a failure alert is written.
            dllTo.SelectedIndex = 0;
            txtHelpTitle.Text = "";
            editHelpBody.Text = "";
            Response.Write("<script>alert('数据添加失败！');</script>");
        }
    }
}
