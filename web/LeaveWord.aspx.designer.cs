public partial class LeaveWord {
    protected System.Web.UI.WebControls.GridView grvLeaveWord;
    protected System.Web.UI.WebControls.LinkButton btnFirst;
    protected System.Web.UI.WebControls.LinkButton btnPrev;
    protected System.Web.UI.WebControls.LinkButton btnNext;
    protected System.Web.UI.WebControls.LinkButton btnLast;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnGO;
    protected System.Web.UI.WebControls.TextBox txtNickName;
    protected System.Web.UI.WebControls.TextBox txtEmail;
    protected System.Web.UI.WebControls.TextBox txtQQ;
    protected System.Web.UI.WebControls.TextBox txtLeaveTitle;
    protected System.Web.UI.WebControls.TextBox txtLeaveBody;
}
