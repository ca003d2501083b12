public partial class Bill {
    protected System.Web.UI.WebControls.Label labBill;
}
