public partial class Admin_wzlz {
    protected System.Web.UI.WebControls.GridView grvLeaveword;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnDelete;
    protected System.Web.UI.WebControls.TextBox txtLeaveTitle;
    protected System.Web.UI.WebControls.TextBox txtNickName;
    protected System.Web.UI.WebControls.TextBox txtQQ;
    protected System.Web.UI.WebControls.TextBox txtEmail;
    protected System.Web.UI.WebControls.Label labLeaveBody;
    protected System.Web.UI.WebControls.TextBox txtReplyContent;
    protected System.Web.UI.WebControls.Button btnEdit;
}
