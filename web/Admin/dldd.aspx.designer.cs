public partial class Admin_dldd {
    protected System.Web.UI.WebControls.GridView GridView1;
    protected System.Web.UI.WebControls.Label SumPage;
    protected System.Web.UI.WebControls.LinkButton FistPage;
    protected System.Web.UI.WebControls.LinkButton PrevPage;
    protected System.Web.UI.WebControls.LinkButton NextPage;
    protected System.Web.UI.WebControls.LinkButton LastPage;
    protected System.Web.UI.WebControls.Label FenList;
    protected System.Web.UI.WebControls.TextBox FreePage;
    protected System.Web.UI.WebControls.Button GoToPage;
    protected System.Web.UI.WebControls.DropDownList XChoose;
    protected System.Web.UI.WebControls.TextBox GuanJianZi;
    protected System.Web.UI.WebControls.Button BatchDele;
    protected System.Web.UI.WebControls.Button BatchIng;
    protected System.Web.UI.WebControls.Button BatchOver;
    protected System.Web.UI.WebControls.Label TiShi;
    protected System.Web.UI.WebControls.HiddenField DDID;
    protected System.Web.UI.WebControls.DropDownList FangShi;
    protected System.Web.UI.WebControls.TextBox JinE;
    protected System.Web.UI.WebControls.TextBox RiQi;
}
