public partial class GameSearch {
    protected System.Web.UI.WebControls.DropDownList ddlGame;
    protected System.Web.UI.WebControls.TextBox txtQQ;
    protected System.Web.UI.WebControls.TextBox txtID;
    protected System.Web.UI.WebControls.GridView grdProgress;
    protected System.Web.UI.WebControls.LinkButton FistPage;
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    protected System.Web.UI.WebControls.LinkButton NextPage;
    protected System.Web.UI.WebControls.LinkButton LastPage;
    protected System.Web.UI.WebControls.TextBox FreePage;
    protected System.Web.UI.WebControls.Button GoToPage;
    protected System.Web.UI.WebControls.Label SumPage;
    protected System.Web.UI.WebControls.Label FenList;
}
