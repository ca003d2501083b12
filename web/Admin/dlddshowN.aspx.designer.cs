public partial class Admin_dlddshowN {
    protected System.Web.UI.WebControls.Repeater Repeater1;
}
