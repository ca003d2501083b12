/*
 * Shows either a login form or the current studio's name, switching panels through ShowUser.
 * Page_Load sets the view from UserSite.LoginName, and a successful login click records the visit,
 * adds a login cookie and updates the view in the same postback; an empty field or a failed check
 * redirects to the error page.
 */
using System;
using System.Data.SqlClient;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;

/// Login box user control of DeskTop.Master (field "user"): a studio logs in here.
public partial class UserLogin : System.Web.UI.UserControl
{
    protected void Page_Load(object sender, EventArgs e)
    {
        // A null name becomes "", so ShowUser shows the login form.
        ShowUser(UserSite.LoginName() ?? "");
    }
    //接收并记录工作室登陆信息
    protected void btnLogin_Click(object sender, EventArgs e)
    {
        //判断页面是否为空
        if (txtUserName.Text != "" && txtPassword.Text != "")
        {
            string UserID = "";
            string UserName = "";
            string count = "";
            Users objLogin = new Users();
            //密码与注册时一样加密; 只有审核通过的工作室(State=1)能登录
            SqlDataReader dr = objLogin.GetUserLogin(txtUserName.Text.Trim(), objLogin.Encrypt(txtPassword.Text));
            // Only the first row is read; with no row, UserID stays "" and the redirect branch
            // runs.
            if (dr.Read())
            {
                UserID = dr["UserID"].ToString();
                UserName = dr["UserName"].ToString();
                count = dr["LoginTimes"].ToString();
            }
            dr.Close();
            // The stored login count is incremented by one; int.Parse throws if LoginTimes is not
            // numeric.
            if (UserID != "")
            {
                //记录登陆信息
                objLogin.AddUsersInfo(int.Parse(UserID), Page.Request.UserHostAddress, int.Parse(count) + 1);
                Response.Cookies.Add(UserSite.LoginCookie(UserName));
                // Page_Load ran before this click with the old state, so the view must be
                // refreshed here.
                ShowUser(UserName);
            }
            else //登陆失败
            {
                Response.Redirect("~/Error/Msg.aspx?ErrorUrl=2");
            }
        }
        else//为空
        {
            Response.Redirect("~/Error/Msg.aspx?ErrorUrl=1");
        }
    }
    //显示登录框或当前工作室
    private void ShowUser(string name)
    {
        // Exactly one panel is visible for any name.
        pnlLogin.Visible = name == "";
        pnlUser.Visible = name != "";
        labUserName.Text = Server.HtmlEncode(name);
    }
}
