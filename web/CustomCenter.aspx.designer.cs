public partial class CustomCenter {
    protected System.Web.UI.WebControls.DataList dlCustom;
    protected System.Web.UI.WebControls.Label labCompanyName;
    protected System.Web.UI.WebControls.Label labCompanyAddress;
    protected System.Web.UI.WebControls.Label labCompanyPost;
    protected System.Web.UI.WebControls.Label labCompanyPhone;
    protected System.Web.UI.WebControls.Label labCompanyFax;
    protected System.Web.UI.WebControls.Label labCompanyEmail;
    protected System.Web.UI.WebControls.Label labCompanyQQ;
}
