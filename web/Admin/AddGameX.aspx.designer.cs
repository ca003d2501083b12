public partial class Admin_AddGameX {
    protected System.Web.UI.WebControls.TextBox txtGameName;
    protected System.Web.UI.WebControls.TextBox txtGameRank;
}
