public partial class Admin_MessageOrder {
    protected System.Web.UI.WebControls.Panel panMessage;
    protected System.Web.UI.WebControls.Button btnDelete;
    protected System.Web.UI.WebControls.GridView grvMessage;
    protected System.Web.UI.WebControls.Label SumPage;
    protected System.Web.UI.WebControls.LinkButton FistPage;
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    protected System.Web.UI.WebControls.LinkButton NextPage;
    protected System.Web.UI.WebControls.LinkButton LastPage;
    protected System.Web.UI.WebControls.Label FenList;
    protected System.Web.UI.WebControls.TextBox FreePage;
    protected System.Web.UI.WebControls.Button GoToPage;
    protected System.Web.UI.WebControls.Label labMessageID;
    protected System.Web.UI.WebControls.Label labMessageLine;
    protected System.Web.UI.WebControls.Label labGameName;
    protected System.Web.UI.WebControls.Label labQQ;
    protected System.Web.UI.WebControls.Label labOrder;
    protected System.Web.UI.WebControls.Label labPhone;
    protected System.Web.UI.WebControls.Label labTime;
}
