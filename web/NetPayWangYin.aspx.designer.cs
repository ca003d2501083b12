public partial class NetPayWangYin {
    protected System.Web.UI.WebControls.TextBox PayID;
    protected System.Web.UI.WebControls.TextBox PayName;
    protected System.Web.UI.WebControls.TextBox T_price;
    protected System.Web.UI.WebControls.Button Button1;
}
