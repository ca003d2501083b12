public partial class Admin_Login {
    protected System.Web.UI.WebControls.TextBox admin;
    protected System.Web.UI.WebControls.TextBox UserPassword;
    protected System.Web.UI.WebControls.TextBox Validator;
    protected System.Web.UI.WebControls.Image ValidateImage;
}
