public partial class Join {
    protected System.Web.UI.WebControls.Label labCompany;
    protected System.Web.UI.WebControls.Label JoinTitle;
    protected System.Web.UI.WebControls.Label JoinBody;
    protected System.Web.UI.WebControls.Label labTime;
}
