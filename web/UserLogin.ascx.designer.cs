public partial class UserLogin {
    protected System.Web.UI.WebControls.Panel pnlLogin;
    protected System.Web.UI.WebControls.TextBox txtUserName;
    protected System.Web.UI.WebControls.TextBox txtPassword;
    protected System.Web.UI.WebControls.Button btnLogin;
    protected System.Web.UI.WebControls.Panel pnlUser;
    protected System.Web.UI.WebControls.Label labUserName;
}
