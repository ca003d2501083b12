public partial class datex {
    protected System.Web.UI.WebControls.HiddenField hidd;
}
