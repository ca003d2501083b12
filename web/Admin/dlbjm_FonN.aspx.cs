/*
 * Shows wan_Company phone numbers in Repeater1 with an editable box for each item. An "Edit"
 * command from any item saves every item's box, not only the clicked one, and then shows one
 * message.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_dlbjm_FonN : System.Web.UI.Page
{
    private string str = "";
    private AdminSite Admin_SQL = new AdminSite();
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite user = new UserSite();
        if (user.admin_NoTop(false))
        { return; }
        if (!Page.IsPostBack)
        {
            // The repeater is bound only on the first request, so numbers typed before a postback
            // are still in the boxes when the command handler reads them.
            str = "select CompanyID,CompanyPhone from wan_Company";
            Admin_SQL.Repeater_Bind(str, Repeater1, true);
        }
    }
    protected void Repeater1_ItemCommand(object source, RepeaterCommandEventArgs e)
    {
        TextBox dianhua = new TextBox();
        LinkButton Edit = new LinkButton();
        if (e.CommandName == "Edit")
        {
            for (int R_Sum = 0; R_Sum <= Repeater1.Items.Count - 1; R_Sum++)
            {
                dianhua = (TextBox)Repeater1.Items[R_Sum].FindControl("dianhua");
                Edit = (LinkButton)Repeater1.Items[R_Sum].FindControl("Edit");
                // Each item's own Edit button carries its CompanyID as CommandArgument, so each
                // item gets one update.
                str = "update wan_Company set CompanyPhone='" + Admin_SQL.FiltChar(dianhua.Text) + "' where CompanyID=" + Edit.CommandArgument.ToString();
                Admin_SQL.SQL_Execute(str);
            }
            Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "批量电话修改成功！", "Errr",false);
        }
    }
}
