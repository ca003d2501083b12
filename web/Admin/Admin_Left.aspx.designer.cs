public partial class Admin_Admin_Left {
    protected System.Web.UI.WebControls.Label xname;
    protected System.Web.UI.WebControls.Label xclass;
    protected System.Web.UI.WebControls.Label xmassage;
}
