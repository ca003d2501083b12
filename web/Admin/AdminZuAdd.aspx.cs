/*
 * Adds an admin role. After admin_NoTop(false) lets the page continue, btnAdd_Click rejects an
 * empty name. It then joins the values of the checked RoleList items into one permission string
 * and inserts the name and that string into wan_Role with a parameterized command, reporting the
 * result in Literal1.
 */
using System;
using System.Configuration;
using System.Data.SqlClient;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public partial class Admin_AdminZuAdd : System.Web.UI.Page
{
    protected void Page_Load(object sender, EventArgs e)
    {
        //首先检查模块权限
        UserSite UserSite = new UserSite();
        if (UserSite.admin_NoTop(false))
        {
            return;
        }
    }
    //添加管理组：组名及所选页面的权限号，按",n,n,"存入RoleNo
    protected void btnAdd_Click(object sender, EventArgs e)
    {
        AdminSite Admin_SQL = new AdminSite();
        if (RoleName.Text.Trim() == "")
        {
            Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "管理组名称不能为空！", "errr", false);
            return;
        }
        // The string starts with a comma and every value is followed by one, so checking 1001 and
        // 4001 gives ",1001,4001,", and checking nothing stores ",".
        string RoleNo = ",";
        foreach (ListItem item in RoleList.Items)
        {
            if (item.Selected)
            {
                RoleNo += item.Value + ",";
            }
        }
        // The using block closes the connection even if ExecuteNonQuery throws. In that case the
        // success message below is never set.
        using (SqlConnection conn = new SqlConnection(ConfigurationManager.ConnectionStrings["SQLCONNECTIONSTRING"].ConnectionString))
        {
            SqlCommand cmd = new SqlCommand("insert into wan_Role (RoleName,RoleNo) values (@RoleName,@RoleNo)", conn);
            // The trimmed name passes through FiltChar before it is bound as a parameter.
            cmd.Parameters.AddWithValue("@RoleName", Admin_SQL.FiltChar(RoleName.Text.Trim()));
            cmd.Parameters.AddWithValue("@RoleNo", RoleNo);
            conn.Open();
            cmd.ExecuteNonQuery();
        }
        Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "恭喜您！添加管理组成功！", "errr", false);
    }
}
