public partial class Admin_game {
    protected System.Web.UI.WebControls.Repeater Repeater1;
}
