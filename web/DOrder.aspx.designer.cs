public partial class DOrder {
    protected System.Web.UI.WebControls.Label labAgree;
}
