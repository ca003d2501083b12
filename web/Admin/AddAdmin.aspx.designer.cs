public partial class Admin_AddAdmin {
    protected System.Web.UI.WebControls.DropDownList ZuLei;
    protected System.Web.UI.WebControls.TextBox AdminName;
    protected System.Web.UI.WebControls.TextBox AdminPass;
    protected System.Web.UI.WebControls.Button Button1;
    protected System.Web.UI.WebControls.Literal Literal1;
}
