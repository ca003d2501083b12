public partial class Admin_OnLinePayManage {
    protected System.Web.UI.WebControls.GridView grvOnlinePay;
    protected System.Web.UI.WebControls.Label labOnlineName;
    protected System.Web.UI.WebControls.TextBox txtOnlineIntro;
    protected System.Web.UI.WebControls.TextBox txtOnlineAccount;
    protected System.Web.UI.WebControls.TextBox txtOnlineKey;
}
