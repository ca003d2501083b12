public partial class Admin_hydt {
    protected System.Web.UI.WebControls.GridView grvMoveMent;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnDelete;
    protected System.Web.UI.WebControls.TextBox txtMoveMentTitle;
    protected CuteEditor.Editor editMoveMentBody;
    protected System.Web.UI.WebControls.Button btnEdit;
}
