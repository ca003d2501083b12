public partial class SearchGame {
    protected System.Web.UI.WebControls.Panel PanLogin;
    protected System.Web.UI.WebControls.Panel PanUnlogin;
    protected System.Web.UI.WebControls.Label labGameName;
    protected System.Web.UI.WebControls.Label labMessageOrder;
    protected System.Web.UI.WebControls.Label labTitle;
    protected System.Web.UI.WebControls.Label labGameName1;
    protected System.Web.UI.WebControls.Label labOnline;
    protected System.Web.UI.WebControls.Label labPhone;
    protected System.Web.UI.WebControls.Label labQQ;
    protected System.Web.UI.WebControls.Label labOrder;
}
