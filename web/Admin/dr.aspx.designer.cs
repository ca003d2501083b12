public partial class Admin_dr {
    protected System.Web.UI.WebControls.FileUpload FileUp;
    protected System.Web.UI.WebControls.TextBox Mname;
    protected System.Web.UI.WebControls.TextBox Path;
    protected System.Web.UI.WebControls.CheckBox moren;
    protected System.Web.UI.WebControls.Literal Literal1;
}
