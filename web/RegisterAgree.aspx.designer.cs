public partial class RegisterAgree {
    protected System.Web.UI.WebControls.Label labCompany;
    protected System.Web.UI.WebControls.Label labCompanyName1;
    protected System.Web.UI.WebControls.Label labServerAgree;
}
