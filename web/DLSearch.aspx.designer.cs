public partial class DLSearch {
    protected System.Web.UI.WebControls.DropDownList ddlGame;
    protected System.Web.UI.WebControls.DropDownList ddlAddress;
    protected System.Web.UI.WebControls.DataList dlAddress;
    protected System.Web.UI.WebControls.TextBox txtPracticeName;
    protected System.Web.UI.WebControls.Literal litAddress;
    protected System.Web.UI.WebControls.Literal litCount;
    protected System.Web.UI.WebControls.Literal litGameName;
    protected System.Web.UI.WebControls.GridView grvPractice;
    protected System.Web.UI.WebControls.LinkButton FistPage;
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    protected System.Web.UI.WebControls.LinkButton NextPage;
    protected System.Web.UI.WebControls.LinkButton LastPage;
    protected System.Web.UI.WebControls.TextBox FreePage;
    protected System.Web.UI.WebControls.Button GoToPage;
    protected System.Web.UI.WebControls.Label SumPage;
    protected System.Web.UI.WebControls.Label FenList;
}
