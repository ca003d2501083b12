public partial class DLPage {
    protected System.Web.UI.WebControls.Panel panPractice;
    protected System.Web.UI.WebControls.Label labPracticeName;
    protected System.Web.UI.WebControls.Label labAddress;
    protected System.Web.UI.WebControls.Label labSimple;
    protected System.Web.UI.WebControls.Label labIntro;
    protected System.Web.UI.WebControls.Label labQQ;
    protected System.Web.UI.WebControls.Label labPhone;
    protected System.Web.UI.WebControls.Label labMobile;
    protected System.Web.UI.WebControls.Label labEmail;
    protected System.Web.UI.WebControls.Label labCreateTime;
    protected System.Web.UI.WebControls.Image imgPractice;
    protected System.Web.UI.WebControls.HyperLink hlNotice;
    protected System.Web.UI.WebControls.HyperLink hlOrder;
    protected System.Web.UI.WebControls.DataList dlPrNotice;
    protected System.Web.UI.WebControls.GridView grvBusiness;
}
