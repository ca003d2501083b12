public partial class Admin_cjwt {
    protected System.Web.UI.WebControls.GridView grvHelp;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnDelete;
    protected System.Web.UI.WebControls.TextBox txtHelpTitle;
    protected CuteEditor.Editor editHelpBody;
    protected System.Web.UI.WebControls.Button btnEdit;
}
