public partial class Error_Msg {
    protected System.Web.UI.WebControls.Label labMsg;
    protected System.Web.UI.WebControls.Literal litMsg;
}
