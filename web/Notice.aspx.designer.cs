public partial class Notice {
    protected System.Web.UI.WebControls.Label labNoticeTitle;
    protected System.Web.UI.WebControls.Label labNotice;
    protected System.Web.UI.WebControls.Label labDate;
    protected System.Web.UI.WebControls.Label labName;
}
