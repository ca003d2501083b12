public partial class Admin_ly {
    protected System.Web.UI.WebControls.GridView GridView1;
    protected System.Web.UI.WebControls.Label SumPage;
    protected System.Web.UI.WebControls.LinkButton FistPage;
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    protected System.Web.UI.WebControls.LinkButton NextPage;
    protected System.Web.UI.WebControls.LinkButton LastPage;
    protected System.Web.UI.WebControls.Label FenList;
    protected System.Web.UI.WebControls.TextBox FreePage;
    protected System.Web.UI.WebControls.Button GoToPage;
    protected System.Web.UI.WebControls.Button BatchDele;
    protected System.Web.UI.WebControls.Label TiShi;
}
