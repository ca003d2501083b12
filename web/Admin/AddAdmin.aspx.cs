/*
 * Inserts a new wan_Admin row or edits an existing one, and the UserID query string decides which.
 * Page_Load fills the role list from wan_Role and sets the button caption. In edit mode it also
 * preselects the stored role and locks the name box. Button1_Click reads that caption back on
 * postback to choose between insert and update, and the shared str field holds whatever SQL the
 * current step runs.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;

public partial class Admin_AddAdmin : System.Web.UI.Page//用户验证
{
    AdminSite Admin_SQL = new AdminSite();
    string str = "";
    protected void Page_Load(object sender, EventArgs e)
    {
        UserSite UserSql = new UserSite();
        // When admin_NoTop(false) returns true, loading stops here, so the role list and the
        // button caption stay unset.
        if (UserSql.admin_NoTop(false) == true)
        {
            return;
        }

        // Only the first request fills the list and sets the caption; Button1_Click later depends
        // on that caption coming back with the postback.
        if (!Page.IsPostBack)
        {
            str = "select RoleID,RoleName from wan_Role";
            SqlDataReader dr = Admin_SQL.Data_Reader(str);
            while (dr.Read())
            {
                ZuLei.Items.Add(new ListItem(dr[1].ToString(), dr[0].ToString()));
            }
            dr.Close();

            // A missing, empty or non-numeric UserID gives add mode; any value IsNumeric accepts
            // gives edit mode.
            if (Request.QueryString["UserID"] == null || Request.QueryString["UserID"].ToString() == "" || Admin_SQL.IsNumeric(Request.QueryString["UserID"].ToString()) == false)
            {
                Button1.Text = "添加管理员";
                Button1.Attributes.Add("onclick", "return yz()");
            }
            else
            {
                Button1.Text = "修改管理员";
                Button1.Attributes.Add("onclick", "return yzxg()");
                int userid = 0;
                int.TryParse(Request.QueryString["UserID"], out userid);
                str = "select RoleID,UserName from wan_Admin where UserID=" + userid.ToString();
                AdminSite AdminSql = new AdminSite();
                SqlDataReader dr1 = AdminSql.Data_Reader(str);
                if (dr1.Read())
                {
                    // Selects the role whose value equals the stored RoleID; with no match the
                    // list keeps its default first item.
                    for (int i = 0; i <= ZuLei.Items.Count-1; i++)
                    {
                        if (ZuLei.Items[i].Value == dr1[0].ToString())
                        {
                            ZuLei.SelectedIndex = i;
                            break;
                        }
                    }
                    AdminName.Text = dr1[1].ToString();
                    // Only the account named admin gets its role list disabled, so its role cannot
                    // be changed here, while the name box is disabled for every edited account.
                    if (AdminName.Text == "admin")
                    {
                        ZuLei.Enabled = false;
                    }
                    AdminName.Enabled = false;
                    dr1.Close();
                }
            }
        }
    }
    protected void Button1_Click(object sender, EventArgs e)
    {
        Users Users = new Users();
        string zl = Admin_SQL.FiltChar(ZuLei.SelectedValue);
        string adminname = Admin_SQL.FiltChar(AdminName.Text.Trim());
        string adminpass = Admin_SQL.FiltChar(AdminPass.Text.Trim());
        // The typed password is kept before encryption so the message can show it and so edit mode
        // can tell whether a new one was typed.
        string plainPassword = adminpass;
        adminpass = Users.Encrypt(adminpass);

        if (Button1.Text == "添加管理员")
        {
            str = "select UserName from wan_Admin where UserName='" + adminname + "'";
            if (Admin_SQL.GetDataCount(str) > 0)
            {
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "对不起！此管理员已经存在，请更换其他名字！", "errr", false);
                return;
            }
            else
            {
                str = "insert wan_Admin (UserName,Password,RoleID) values ('" + adminname + "','" + adminpass + "','" + zl + "')";
                Admin_SQL.SQL_Execute(str);
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "恭喜您！添加管理员成功！<br/>请牢记您的密码：" + plainPassword, "errr", false);
            }
        }
        else if (Button1.Text == "修改管理员")
        {
            int userid = 0;
            // The id is read again from the query string, which stays on the URL across the
            // postback; a value that fails to parse becomes 0.
            int.TryParse(Request.QueryString["UserID"], out userid);
            // A blank password field leaves the stored password as it was: only the name and role
            // are written.
            if (plainPassword == "")
            {
                str = "update wan_Admin set UserName='" + adminname + "',RoleID='" + zl + "' where UserID=" + userid.ToString();
                Admin_SQL.SQL_Execute(str);
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "恭喜您！修改管理员成功！", "errr", false);
            }
            else
            {
                str = "update wan_Admin set UserName='" + adminname + "',Password='" + adminpass + "',RoleID='" + zl + "' where UserID=" + userid.ToString();
                Admin_SQL.SQL_Execute(str);
                Literal1.Text = Admin_SQL.ErrStr("系统提示信息", "恭喜您！修改管理员成功！<br/>请牢记您的密码：" + plainPassword, "errr", false);
            }
        }
    }
}
