public partial class Admin_AddNoticeX {
    protected System.Web.UI.WebControls.TextBox txtNoticeTitle;
    protected CuteEditor.Editor editNoticeBody;
}
