public partial class PayMoney {
    protected System.Web.UI.WebControls.GridView grvMoney;
}
