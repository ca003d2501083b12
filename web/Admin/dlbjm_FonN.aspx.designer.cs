public partial class Admin_dlbjm_FonN {
    protected System.Web.UI.WebControls.Repeater Repeater1;
    protected System.Web.UI.WebControls.Literal Literal1;
}
