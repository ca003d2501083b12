public partial class Admin_dlbjm_LogN {
    protected System.Web.UI.WebControls.Repeater Repeater1;
    protected System.Web.UI.WebControls.TextBox title;
    protected CuteEditor.Editor zhengwen;
    protected System.Web.UI.WebControls.Button queding;
    protected System.Web.UI.WebControls.Literal Literal1;
}
