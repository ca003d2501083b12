public partial class Admin_ml {
    protected System.Web.UI.WebControls.GridView grvGame;
    protected System.Web.UI.WebControls.Label labCurrentIndex;
    protected System.Web.UI.WebControls.TextBox txtGoPage;
    protected System.Web.UI.WebControls.Button btnDelete;
    protected System.Web.UI.WebControls.TextBox txtGameName;
    protected System.Web.UI.WebControls.TextBox txtGameRank;
    protected System.Web.UI.WebControls.Button btnEdit;
}
