public partial class Admin_AddMoveMentX {
    protected System.Web.UI.WebControls.TextBox txtMoveMentTitle;
    protected CuteEditor.Editor editMoveMentBody;
}
