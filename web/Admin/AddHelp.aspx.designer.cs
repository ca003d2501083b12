public partial class Admin_AddHelp {
    protected System.Web.UI.WebControls.DropDownList dllTo;
    protected System.Web.UI.WebControls.TextBox txtHelpTitle;
    protected CuteEditor.Editor editHelpBody;
}
