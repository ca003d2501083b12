/*
 * Lets an administrator edit the join-terms records in wan_Join. Page_Load checks login and role
 * 3000 first. On the first request it lists every wan_Join row in Repeater1. When the query string
 * carries a numeric id that matches a row, it loads that row's title and body into the editor and
 * enables the save button. queding_Click reads the id from the query string again and writes the
 * edited title and body, the current user's name and the server time back to that row.
 */
#pragma warning disable 1591

using System;
using System.Data.SqlClient;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

/// <summary>
/// 首页加盟条款管理页。
/// </summary>
public class Admin_dlbjm_indexN : Page, IRequiresSessionState {

    protected Repeater Repeater1;
    protected TextBox title;
    protected CuteEditor.Editor zhengwen;
    protected Button queding;
    protected Literal Literal1;
    protected HtmlForm form1;

    private string str = "";
    private AdminSite Admin_SQL = new AdminSite();

    protected void Page_Load(object sender, EventArgs e) {
        UserSite userSite = new UserSite();
        if (userSite.admin_NoTop(false)) {
            return;
        }
        AdminSite adminSite = new AdminSite();
        if (!adminSite.AdminRole(3000)) {
            Response.Redirect("Error.aspx");
            return;
        }
        if (!this.Page.IsPostBack) {
            str = "select JoinID,JoinTitle,JoinTime,Name from wan_Join";
            Admin_SQL.Repeater_Bind(str, Repeater1, true);
            // With no id the save button is disabled. An id that is non-numeric or matches no row
            // leaves the button's state as it was.
            if (Request.QueryString["id"] != null) {
                str = Request.QueryString["id"].ToString();
                str = Admin_SQL.FiltChar(str);
                int joinId;
                if (str != "" && int.TryParse(str, out joinId)) {
                    str = "select JoinTitle,JoinBody from wan_Join where JoinID=" + joinId;
                    SqlDataReader reader = Admin_SQL.Data_Reader(str);
                    if (reader.HasRows) {
                        reader.Read();
                        title.Text = reader[0].ToString();
                        zhengwen.Text = reader[1].ToString();
                        // The reader and the helper's connection are closed before the early
                        // return that keeps the loaded values on screen.
                        reader.Close();
                        Admin_SQL.Data_Close();
                        queding.Enabled = true;
                        return;
                    }
                }
            } else {
                queding.Enabled = false;
            }
        }
    }

    protected void queding_Click(object sender, EventArgs e) {
        string joinTitle = Admin_SQL.FiltChar(title.Text);
        // The body is editor HTML, so it skips FiltChar and only doubles single quotes to fit
        // inside the quoted SQL literal.
        string joinBody = zhengwen.Text.ToString().Replace("'", "''");
        string name = Admin_SQL.GetName(Session["UserID"].ToString()).Replace("'", "''");
        int joinId;
        // A missing or non-numeric id leaves joinId at 0, so the update then targets JoinID=0.
        int.TryParse(Request.QueryString["id"], out joinId);
        str = "update wan_Join set JoinTitle='" + joinTitle
            + "',JoinBody='" + joinBody
            + "',JoinTime=getdate(),Name='" + name
            + "' where JoinID=" + joinId;
        Admin_SQL.SQL_Execute(str);
        Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "修改首页加盟条款成功！", "Errr", true);
    }
}
